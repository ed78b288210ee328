''' <summary>
''' Lists the installed skins (the .ski files in the Skins folder), installs a skin file that the
''' user picks by copying it in, and selects the skin in use (the SkinName setting). The skin is
''' the licence: this form only copies what the user gives it and never writes a skin.
''' </summary>
Public Class SkinsForm
    Inherits BaseForm

    ''' <summary>
    ''' Raised after another skin has been selected; Main.CurrentSkin is reset by then.
    ''' </summary>
    Public Event LoadSkin()

    Private LblInfo As New Label
    Private WithEvents LstSkins As New ListBox
    Private WithEvents BtnInstall As New Button
    Private WithEvents BtnUse As New Button
    Private WithEvents BtnClose As New Button

    Public Sub New(ByVal Title As String)
        MyBase.New()
        If Title = "" Then Title = "Skins"
        Me.Text = Title
        Me.ClientSize = New Size(440, 250)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        LblInfo.SetBounds(12, 12, 416, 44)
        LblInfo.Text = "These are the skins installed on this computer. Select one and click 'Use', or click 'Install...' to add a skin file (.ski)."
        LstSkins.SetBounds(12, 62, 320, 176)
        LstSkins.IntegralHeight = False
        BtnInstall.SetBounds(344, 62, 84, 24)
        BtnInstall.Text = "&Install..."
        BtnUse.SetBounds(344, 92, 84, 24)
        BtnUse.Text = "&Use"
        BtnClose.SetBounds(344, 214, 84, 24)
        BtnClose.Text = "&Close"
        BtnClose.DialogResult = DialogResult.Cancel
        Me.CancelButton = BtnClose
        Me.Controls.AddRange(New Control() {LblInfo, LstSkins, BtnInstall, BtnUse, BtnClose})

        BindSkins()
    End Sub

    ''' <summary>
    ''' The Skins folder beside Synchs and Log, in the parent of the executable's folder. It is
    ''' created if missing.
    ''' </summary>
    Public Shared Function SkinDirectory() As System.IO.DirectoryInfo
        Dim D As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(Application.ExecutablePath))
        D = New System.IO.DirectoryInfo(System.IO.Path.Combine(D.Parent.FullName, "Skins"))
        If Not D.Exists Then D.Create()
        Return D
    End Function

    ''' <summary>
    ''' Used when no valid skin exists: the form asks for a skin file to install.
    ''' </summary>
    Public Sub PromptForInstall()
        LblInfo.Text = "There is no valid skin installed. The skin holds your licence: click 'Install...' and choose the skin file (.ski) that you were given."
        Me.AcceptButton = BtnInstall
    End Sub

    Private Sub BindSkins()
        Dim Current As String = Settings.GetSetting(LocalSettings.Keys.SkinName, "Default")
        LstSkins.Items.Clear()
        For Each F As System.IO.FileInfo In SkinDirectory().GetFiles("*.ski")
            Dim Name As String = System.IO.Path.GetFileNameWithoutExtension(F.Name)
            LstSkins.Items.Add(Name)
            If Name.ToLower = Current.ToLower Then LstSkins.SelectedIndex = LstSkins.Items.Count - 1
        Next
        BtnUse.Enabled = LstSkins.Items.Count > 0
    End Sub

    Private Sub BtnInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnInstall.Click
        Using Dlg As New OpenFileDialog
            Dlg.Title = "Install Skin"
            Dlg.Filter = "Skin files (*.ski)|*.ski"
            If Dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            Try
                Dim Target As String = System.IO.Path.Combine(SkinDirectory().FullName, System.IO.Path.GetFileName(Dlg.FileName))
                If System.IO.File.Exists(Target) Then
                    If MsgBox("A skin with this name is already installed. Would you like to replace it?", MsgBoxStyle.YesNo, "Install Skin") = MsgBoxResult.No Then Exit Sub
                End If
                System.IO.File.Copy(Dlg.FileName, Target, True)
                Dim Name As String = System.IO.Path.GetFileNameWithoutExtension(Target)
                BindSkins()
                LstSkins.SelectedItem = Name
                ' A skin that is refused is not kept.
                If Not UseSkin(Name) Then
                    System.IO.File.Delete(Target)
                    BindSkins()
                End If
            Catch ex As Exception
                MsgBox("The skin could not be installed (" & ex.Message & ")", MsgBoxStyle.OkOnly, "Install Skin")
            End Try
        End Using
    End Sub

    Private Sub BtnUse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnUse.Click, LstSkins.DoubleClick
        If LstSkins.SelectedItem Is Nothing Then Exit Sub
        UseSkin(CStr(LstSkins.SelectedItem))
    End Sub

    ''' <summary>
    ''' A skin that cannot be read is reported and not selected (False).
    ''' </summary>
    Private Function UseSkin(ByVal Name As String) As Boolean
        Try
            If DataTransportAgentCommon.Skin.Load(Name, SkinDirectory().FullName, False) Is Nothing Then
                Throw New Exception("the file holds no skin")
            End If
        Catch ex As Exception
            MsgBox("The skin '" & Name & "' could not be loaded (" & ex.Message & ")", MsgBoxStyle.OkOnly, "Skins")
            Return False
        End Try
        Settings.SetSetting(LocalSettings.Keys.SkinName, Name)
        ' The next read of CurrentSkin loads the selected skin.
        Main.CurrentSkin = Nothing
        LblInfo.Text = "The skin '" & Name & "' is now in use."
        RaiseEvent LoadSkin()
        Return True
    End Function

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

End Class
