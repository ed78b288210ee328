' Edits the settings of a file-synchronization job in a WinForms user control. On Load the two
' dropdowns are filled from enum names, with underscores shown as spaces, and the controls are
' filled from the job held in SynchToEdit. Save reverses this, turning dropdown text back into
' enum values by restoring the underscores. The FTP-details and compression sub-controls bind and
' save through the same job object, the FTP one only when the transfer type is FTP. The test
' button saves first, then lists the source files the job would select.
Imports TorteTo.Compression

Imports System.IO

Imports TorteTo.TransferInterface
Imports TorteTo.SynchronizeBase

Imports TorteTo

Imports TorteTo.TransferInterface.SettingsControls

Namespace synchronizeFiles
Public Class SettingsControl
    Inherits TorteTo.SettingsControlBase

    ''' <summary>
    ''' Casts the base job to SynchronizeFiles. CType throws InvalidCastException if SynchToEdit
    ''' holds a different SynchronizeBase subtype.
    ''' </summary>
    Private ReadOnly Property Synch() As SynchronizeFiles
        Get
            Return CType(SynchToEdit, SynchronizeFiles)
        End Get
    End Property


    Public Sub New(ByVal S As SynchronizeBase)
        SynchToEdit = S
        InitializeComponent()

        ' Opens on the source tab whatever tab the designer left selected.
        TabControl1.SelectedTab = TabSource
    End Sub

    Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The dropdowns must be filled before the IndexOf lookups below. If a name is not found,
        ' IndexOf returns -1 and the dropdown is left with no selection.
        BindFileFilterTypes()

        BindOverwriteTypes()

        TxtSourceDirectory.Text = Synch.SourceDirectory
        TxtDestinationDirectory.Text = Synch.DestinationDirectory
        TxtFileFilter.Text = Synch.FileFilterString
        ChkSynchronizeDeletions.Checked = Synch.SynchronizeDeletedFilesFromSource
        ChkSubDirectories.Checked = Synch.IncludeSubDirectories
        ' The enum name is turned into its display form, e.g. Regular_expression_match becomes
        ' "Regular expression match".
        DrpFiles.SelectedIndex = DrpFiles.Items.IndexOf(Synch.FileFilterType.ToString.Replace("_", " "))
        DrpOverwrite.SelectedIndex = DrpOverwrite.Items.IndexOf(Synch.OverwriteType.ToString.Replace("_", " "))
        ' Each panel is shown only for its own transfer type, so any other type hides both.
        FTPDetails.Visible = Synch.TransferType = SynchronizeFiles.TransferTypes.FTP
        PnlFileCopy.Visible = Synch.TransferType = SynchronizeFiles.TransferTypes.NetworkCopy

        If Synch.ExcludeFilteredFiles Then
            RadExcludeFilter.Checked = True
        Else
            RadIncludeFilter.Checked = True
        End If

        ' Called directly because assigning Checked raises CheckedChanged only when the value
        ' actually changes. This keeps the text colour in step on first load.
        RadFilter_CheckedChanged(Nothing, Nothing)

        If Synch.TransferType = SynchronizeFiles.TransferTypes.FTP Then
            FTPDetails.BindData(Synch)
        End If

        CtlCompressionSettings.BindData(Synch)
    End Sub

    Private Sub BindFileFilterTypes()

        DrpFiles.Items.Clear()

        For Each T As String In [Enum].GetNames(GetType(SynchronizeFiles.FileFilterTypes))
            'We add these to the combobox with their underscores removed
            DrpFiles.Items.Add(T.Replace("_", " "))
        Next

    End Sub

    Private Sub BindOverwriteTypes()

        DrpOverwrite.Items.Clear()

        For Each T As String In [Enum].GetNames(GetType(SynchronizeFiles.OverwriteTypes))
            'We add these to the combobox with their underscores removed
            DrpOverwrite.Items.Add(T.Replace("_", " "))
        Next

    End Sub


    Public Overrides Sub Save()
        ' Enum.Parse throws ArgumentException when the dropdown text is empty or matches no name.
        ' This is the first assignment, so a throw here leaves the job untouched. A throw on the
        ' overwrite line leaves the earlier assignments already written.
        Synch.FileFilterType = CType([Enum].Parse(GetType(SynchronizeFiles.FileFilterTypes), DrpFiles.Text.Replace(" ", "_")), SynchronizeFiles.FileFilterTypes)
        Synch.DestinationDirectory = TxtDestinationDirectory.Text
        Synch.SourceDirectory = TxtSourceDirectory.Text
        Synch.FileFilterString = TxtFileFilter.Text
        Synch.IncludeSubDirectories = ChkSubDirectories.Checked
        Synch.OverwriteType = CType([Enum].Parse(GetType(SynchronizeFiles.OverwriteTypes), DrpOverwrite.Text.Replace(" ", "_")), SynchronizeFiles.OverwriteTypes)
        Synch.SynchronizeDeletedFilesFromSource = ChkSynchronizeDeletions.Checked
        Synch.ExcludeFilteredFiles = RadExcludeFilter.Checked
        CtlCompressionSettings.Save(Synch)

        If Synch.TransferType = SynchronizeFiles.TransferTypes.FTP Then
            FTPDetails.Save(Synch)
        End If
    End Sub


    Private Sub BtnBrowseSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseSource.Click
        Dim FB As FolderBrowserDialog

        Try
            FB = New FolderBrowserDialog

            If FB.ShowDialog() = DialogResult.OK Then
                TxtSourceDirectory.Text = FB.SelectedPath
            End If
        Catch ex As Exception
            MsgBox("Your folder could not be loaded. Please type it in manually", , "Settings")
        Finally
            FB.Dispose()
        End Try

    End Sub

    Private Sub DrpFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpFiles.SelectedIndexChanged
        ' Only the regular-expression mode shows both the regex library button and the
        ' include/exclude panel. There is no Case Else, so an unlisted enum value leaves the
        ' controls as they were.
        Select Case CType([Enum].Parse(GetType(SynchronizeFiles.FileFilterTypes), DrpFiles.Text.Replace(" ", "_")), SynchronizeFiles.FileFilterTypes)
            Case SynchronizeFiles.FileFilterTypes.All_files
                LblFileFilter.Text = ""
                TxtFileFilter.Visible = False
                BtnRegExLibrary.Visible = False
                PnlExcludeFilter.Visible = False
            Case SynchronizeFiles.FileFilterTypes.Regular_expression_match
                LblFileFilter.Text = "Enter a regular expression in the provided textbox. File names matching this regular expression will be synchronized"
                TxtFileFilter.Visible = True
                BtnRegExLibrary.Visible = True
                PnlExcludeFilter.Visible = True
            Case SynchronizeFiles.FileFilterTypes.Wildcard_Match
                LblFileFilter.Text = "Use the wildcard character (*) to indicate a pattern for your files. For example, '*.txt' will copy all text files, or 'holiday*' will copy all files whose name starts with 'holiday'"
                TxtFileFilter.Visible = True
                BtnRegExLibrary.Visible = False
                PnlExcludeFilter.Visible = False
        End Select
    End Sub

    Private Sub BtnBrowseDestination_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseDestination.Click
        Dim FB As FolderBrowserDialog

        Try
            FB = New FolderBrowserDialog

            If FB.ShowDialog() = DialogResult.OK Then
                TxtDestinationDirectory.Text = FB.SelectedPath
            End If
        Catch ex As Exception
            MsgBox("Your folder could not be loaded. Please type it in manually", , "Settings")
        Finally
            FB.Dispose()
        End Try
    End Sub

    Private Sub BtnTestFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTestFiles.Click
        Dim FL As FileListForm

        Try
            ' Saving first means GetSourceFiles uses the values currently on screen. If Save
            ' throws, its message is shown and no file list appears.
            Save()
        Catch ex As Exception
            MsgBox(ex.Message, , "Settings")
            Exit Sub
        End Try

        Try
            ' The wait cursor covers the GetSourceFiles call, which may walk the source directory.
            ' The Finally block restores the normal cursor.
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            FL = New FileListForm

            FL.BindFiles(Synch.GetSourceFiles)
            FL.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
            ' FL is still Nothing if the form's constructor threw, so it is disposed only when it
            ' exists.
            If FL IsNot Nothing Then
                FL.Dispose()
            End If

            ' Focus goes back to the filter box when it is visible, otherwise to the filter-type
            ' dropdown.
            If TxtFileFilter.Visible Then
                TxtFileFilter.Focus()
            Else
                DrpFiles.Focus()
            End If
        End Try
    End Sub

    Private Sub BtnRegExLibrary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRegExLibrary.Click
        ' The regex picker receives OnRegExSelected as a callback, limited to file-name regexes.
        ' It is owned by the parent form and shown modeless, so it stays above that form while the
        ' user keeps working.
        Dim SRF As New TorteTo.SelectRegexForm(AddressOf OnRegExSelected, TorteTo.RegexLibraryItem.RegexTypes.FileNameRecognition)

        Me.ParentForm.AddOwnedForm(SRF)

        SRF.Show()
    End Sub

    Private Sub OnRegExSelected(ByVal R As TorteTo.RegexLibraryItem)
        TxtFileFilter.Text = R.Expression
    End Sub

    ''' <summary>
    ''' The filter text takes the ForeColor of the checked radio button, so include or exclude is
    ''' shown by colour. Because sender and e are never read, Load can call this with Nothing.
    ''' </summary>
    Private Sub RadFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadExcludeFilter.CheckedChanged, RadIncludeFilter.CheckedChanged
        If RadIncludeFilter.Checked Then
            TxtFileFilter.ForeColor = RadIncludeFilter.ForeColor
        Else
            TxtFileFilter.ForeColor = RadExcludeFilter.ForeColor
        End If
    End Sub
End Class
End Namespace
