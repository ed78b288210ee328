''' <summary>
''' Asks the update address for the latest version of the product and says whether it is newer
''' than the running one. The address is the UpdateCheckAddress setting in the program's .config;
''' it is called with ?product=...&amp;version=... and answers the latest version as plain text.
''' </summary>
Public Class CheckForUpdatesForm
    Inherits BaseForm

    ''' <summary>
    ''' Raised when the address has answered with a version, newer or not.
    ''' </summary>
    Public Event UpdatesChecked()

    Private CheckedProduct As String
    Private CheckedVersion As String
    Private LblResult As New Label
    Private WithEvents BtnCheck As New Button
    Private WithEvents BtnClose As New Button

    Public Sub New(ByVal ProductName As String, ByVal Version As String)
        MyBase.New()
        Me.CheckedProduct = ProductName
        Me.CheckedVersion = Version
        Me.Text = "Check for Updates"
        Me.ClientSize = New Size(400, 120)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        LblResult.SetBounds(12, 12, 376, 62)
        LblResult.Text = "Your version is " & Version & "."
        BtnCheck.SetBounds(208, 84, 84, 24)
        BtnCheck.Text = "Check &again"
        BtnClose.SetBounds(304, 84, 84, 24)
        BtnClose.Text = "&Close"
        BtnClose.DialogResult = DialogResult.Cancel
        Me.CancelButton = BtnClose
        Me.Controls.AddRange(New Control() {LblResult, BtnCheck, BtnClose})
    End Sub

    Private Sub CheckForUpdatesForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        CheckForUpdates()
    End Sub

    Private Sub BtnCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCheck.Click
        CheckForUpdates()
    End Sub

    Private Sub CheckForUpdates()
        ' Read from the program's .config file itself: under Mono, once System.Web.Services has been used (the DTA
        ' web service transport), ConfigurationManager.AppSettings reads the web configuration instead.
        Dim Setting As System.Configuration.KeyValueConfigurationElement = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.None).AppSettings.Settings("UpdateCheckAddress")
        Dim Address As String = If(Setting Is Nothing, "", SydaRa.Conversion.ToText(Setting.Value))
        If Address = "" Then
            LblResult.Text = "No update address is set (UpdateCheckAddress in the program's .config file)."
            Exit Sub
        End If
        Try
            Cursor.Current = Cursors.WaitCursor
            LblResult.Text = "Checking for updates..."
            LblResult.Refresh()
            Dim Latest As String
            Using Client As New System.Net.WebClient
                Client.QueryString.Add("product", CheckedProduct)
                Client.QueryString.Add("version", CheckedVersion)
                Latest = Client.DownloadString(Address).Trim
            End Using
            Dim LatestVersion As System.Version = Nothing
            Dim CurrentVersion As System.Version = Nothing
            If Not System.Version.TryParse(Latest, LatestVersion) OrElse Not System.Version.TryParse(CheckedVersion, CurrentVersion) Then
                LblResult.Text = "The update address did not answer with a version number."
                Exit Sub
            End If
            If LatestVersion > CurrentVersion Then
                LblResult.Text = "A newer version (" & LatestVersion.ToString & ") is available. Your version is " & CheckedVersion & "."
            Else
                LblResult.Text = "You have the latest version (" & CheckedVersion & ")."
            End If
            RaiseEvent UpdatesChecked()
        Catch ex As Exception
            LblResult.Text = "The check for updates failed (" & ex.Message & "). Please try again later."
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

End Class
