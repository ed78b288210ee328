''' <summary>
''' Edits the transport folders outside Synchs that LoadSynchs also loads (the
''' OtherSynchsToLinkTo setting, one folder a line).
''' </summary>
Public Class ReferencedSynchsForm
    Inherits BaseForm

    ''' <summary>
    ''' True once the list has been saved.
    ''' </summary>
    Public IsSaved As Boolean = False

    Private LblInfo As New Label
    Private TxtFolders As New TextBox
    Private WithEvents BtnAdd As New Button
    Private WithEvents BtnSave As New Button
    Private WithEvents BtnCancel As New Button

    Public Sub New()
        MyBase.New()
        Me.Text = "Referenced Items"
        Me.ClientSize = New Size(520, 260)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        LblInfo.SetBounds(12, 12, 496, 32)
        LblInfo.Text = "Each line is the folder of a transport (the folder holding its synch.dta) that is loaded together with your own items."
        TxtFolders.Multiline = True
        TxtFolders.ScrollBars = ScrollBars.Both
        TxtFolders.WordWrap = False
        TxtFolders.SetBounds(12, 50, 400, 198)
        BtnAdd.SetBounds(424, 50, 84, 24)
        BtnAdd.Text = "&Add..."
        BtnSave.SetBounds(424, 194, 84, 24)
        BtnSave.Text = "&Save"
        BtnCancel.SetBounds(424, 224, 84, 24)
        BtnCancel.Text = "Cancel"
        BtnCancel.DialogResult = DialogResult.Cancel
        Me.CancelButton = BtnCancel
        Me.Controls.AddRange(New Control() {LblInfo, TxtFolders, BtnAdd, BtnSave, BtnCancel})

        ' The setting separates entries with carriage returns.
        Dim Folders As New ArrayList
        ' The value is split on carriage returns only, so a stored CR LF leaves a leading line
        ' feed, which Trim removes. Blank entries are dropped before the lines fill the box.
        For Each Folder As String In Settings.GetSetting(LocalSettings.Keys.OtherSynchsToLinkTo, "").Split(Chr(13))
            Folder = Folder.Trim
            If Folder <> "" Then Folders.Add(Folder)
        Next
        ' Lines takes a String array, hence the typed ToArray and the cast from the ArrayList.
        TxtFolders.Lines = DirectCast(Folders.ToArray(GetType(String)), String())
    End Sub

    Private Sub BtnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Using Dlg As New FolderBrowserDialog
            Dlg.Description = "Choose the folder of the transport to reference"
            If Dlg.ShowDialog(Me) = DialogResult.OK Then
                ' Only a folder that holds synch.dta is accepted, since that is what each line
                ' must point at. A refused folder leaves the text unchanged.
                If Not System.IO.File.Exists(System.IO.Path.Combine(Dlg.SelectedPath, "synch.dta")) Then
                    MsgBox("This folder holds no transport (synch.dta)", MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                End If
                ' A line break is added only when the box already has text, so the first folder
                ' does not start with an empty line.
                If TxtFolders.Text.Trim <> "" Then TxtFolders.AppendText(vbCrLf)
                TxtFolders.AppendText(Dlg.SelectedPath)
            End If
        End Using
    End Sub

    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' The lines are joined with vbCr, the separator the constructor splits on, and the joined
        ' text replaces the whole previous setting.
        Dim Folders As New SydaRa.Text.StringBuilder(vbCr, 200, True)
        For Each Folder As String In TxtFolders.Lines
            Folders.Append(Folder.Trim)
        Next
        Settings.SetSetting(LocalSettings.Keys.OtherSynchsToLinkTo, Folders.ToString)
        ' IsSaved is set only on this path, so a caller can tell a saved list from a cancelled
        ' dialog.
        IsSaved = True
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
