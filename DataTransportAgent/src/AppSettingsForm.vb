''' <summary>
''' The program's own settings, kept for the local user: the mail server used for notifications,
''' the administrators' addresses for error notices, update checks and the trace window.
''' </summary>
Public Class AppSettingsForm
    Inherits BaseForm

    ''' <summary>
    ''' Raised by the "Check for updates now" button; Main shows the update check.
    ''' </summary>
    Public Event RequestCheckForUpdates(ByVal Obj As Object)

    ''' <summary>
    ''' Each of these seven text boxes is filled from its setting in the constructor and written
    ''' back in BtnSave_Click, and each gets its own labelled row from AddRow.
    ''' </summary>
    Private TxtSmtpServer As New TextBox
    Private TxtSmtpPort As New TextBox
    Private TxtSmtpUserName As New TextBox
    Private TxtSmtpPassword As New TextBox
    Private TxtFromAddress As New TextBox
    Private TxtSubject As New TextBox
    Private TxtAdminEmail As New TextBox
    Private ChkSendNotificationOnError As New CheckBox
    Private ChkCheckForUpdates As New CheckBox
    Private ChkShowTraceForm As New CheckBox
    Private WithEvents BtnCheckForUpdates As New Button
    Private WithEvents BtnSave As New Button
    Private WithEvents BtnCancel As New Button

    Public Sub New()
        MyBase.New()
        Me.Text = "Configuration"
        Me.ClientSize = New Size(420, 378)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        ' Y is the top of the next row, and AddRow advances it by 28 for each text box. The seven
        ' rows therefore start at 12, 40, 68, 96, 124, 152 and 180, and the check boxes begin at Y
        ' = 208.
        Dim Y As Integer = 12
        AddRow("Mail server (SMTP)", TxtSmtpServer, Y)
        AddRow("Port (blank for 25)", TxtSmtpPort, Y)
        AddRow("User name", TxtSmtpUserName, Y)
        ' PasswordChar only masks what is shown; Text still holds the real password, which is
        ' loaded and saved as typed.
        TxtSmtpPassword.PasswordChar = "*"c
        AddRow("Password", TxtSmtpPassword, Y)
        AddRow("From address", TxtFromAddress, Y)
        AddRow("Subject", TxtSubject, Y)
        AddRow("Administrators (a;b)", TxtAdminEmail, Y)

        ChkSendNotificationOnError.Text = "Email the administrators when an error occurs"
        ChkCheckForUpdates.Text = "Remind me to check for updates every month"
        ChkShowTraceForm.Text = "Show the trace window while transports run"
        ' Each check box takes 26 pixels, so they sit at 208, 234 and 260, and the last ends at
        ' 282, above the buttons at 342.
        For Each Chk As CheckBox In New CheckBox() {ChkSendNotificationOnError, ChkCheckForUpdates, ChkShowTraceForm}
            Chk.SetBounds(12, Y, 396, 22)
            Me.Controls.Add(Chk)
            Y += 26
        Next

        ' The buttons are fixed at 342 and end at 366, inside the 378-pixel client height.
        BtnCheckForUpdates.SetBounds(12, 342, 150, 24)
        BtnCheckForUpdates.Text = "Check for &updates now"
        BtnSave.SetBounds(228, 342, 84, 24)
        BtnSave.Text = "&Save"
        BtnCancel.SetBounds(324, 342, 84, 24)
        BtnCancel.Text = "Cancel"
        ' Cancel closes the dialog through its DialogResult, so nothing is written to the
        ' settings.
        BtnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = BtnSave
        Me.CancelButton = BtnCancel
        Me.Controls.AddRange(New Control() {BtnCheckForUpdates, BtnSave, BtnCancel})

        ' Each field falls back to an empty string when its setting is missing, so a mail server
        ' that has never been set up shows as blank boxes.
        TxtSmtpServer.Text = Settings.GetSetting(LocalSettings.Keys.Email_SmtpServer, "")
        TxtSmtpPort.Text = Settings.GetSetting(LocalSettings.Keys.Email_SmtpPort, "")
        TxtSmtpUserName.Text = Settings.GetSetting(LocalSettings.Keys.Email_SmtpUserName, "")
        TxtSmtpPassword.Text = Settings.GetSetting(LocalSettings.Keys.Email_SmtpPassword, "")
        TxtFromAddress.Text = Settings.GetSetting(LocalSettings.Keys.Email_FromAddress, "")
        TxtSubject.Text = Settings.GetSetting(LocalSettings.Keys.Email_Subject, "")
        TxtAdminEmail.Text = Settings.GetSetting(LocalSettings.Keys.AdminEmail, "")
        ' The defaults are those of the readers: SystemTray checks for updates unless told not to.
        ChkSendNotificationOnError.Checked = SydaRa.Conversion.ToBoolean(Settings.GetSetting(LocalSettings.Keys.SendNotificationOnError, "False"))
        ChkCheckForUpdates.Checked = SydaRa.Conversion.ToBoolean(Settings.GetSetting(LocalSettings.Keys.CheckForUpdates, "True"))
        ChkShowTraceForm.Checked = SydaRa.Conversion.ToBoolean(Settings.GetSetting(LocalSettings.Keys.ShowTraceForm, "False"))
    End Sub

    ''' <summary>
    ''' The label sits 3 pixels lower than its box so the two texts line up. Y is ByRef, so after
    ''' the call the caller's Y already points at the next row, 28 pixels down.
    ''' </summary>
    Private Sub AddRow(ByVal Caption As String, ByVal Box As TextBox, ByRef Y As Integer)
        Dim Lbl As New Label
        Lbl.Text = Caption
        Lbl.SetBounds(12, Y + 3, 140, 18)
        Box.SetBounds(156, Y, 252, 21)
        Me.Controls.Add(Lbl)
        Me.Controls.Add(Box)
        Y += 28
    End Sub

    ''' <summary>
    ''' The form makes no update check itself; it only raises the event with itself as the argument.
    ''' </summary>
    Private Sub BtnCheckForUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCheckForUpdates.Click
        RaiseEvent RequestCheckForUpdates(Me)
    End Sub

    ''' <summary>
    ''' The ten values are written one after another. If any SetSetting throws, the message is shown
    ''' and the dialog stays open, and no earlier write is undone here.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        Try
            ' Server, port, user name, sender and administrators are trimmed, but the password and
            ' the subject are saved exactly as typed, spaces included.
            Settings.SetSetting(LocalSettings.Keys.Email_SmtpServer, TxtSmtpServer.Text.Trim)
            Settings.SetSetting(LocalSettings.Keys.Email_SmtpPort, TxtSmtpPort.Text.Trim)
            Settings.SetSetting(LocalSettings.Keys.Email_SmtpUserName, TxtSmtpUserName.Text.Trim)
            Settings.SetSetting(LocalSettings.Keys.Email_SmtpPassword, TxtSmtpPassword.Text)
            Settings.SetSetting(LocalSettings.Keys.Email_FromAddress, TxtFromAddress.Text.Trim)
            Settings.SetSetting(LocalSettings.Keys.Email_Subject, TxtSubject.Text)
            Settings.SetSetting(LocalSettings.Keys.AdminEmail, TxtAdminEmail.Text.Trim)
            ' Booleans are saved through Boolean.ToString as "True" or "False", the same text the
            ' constructor uses for its defaults.
            Settings.SetSetting(LocalSettings.Keys.SendNotificationOnError, ChkSendNotificationOnError.Checked.ToString)
            Settings.SetSetting(LocalSettings.Keys.CheckForUpdates, ChkCheckForUpdates.Checked.ToString)
            Settings.SetSetting(LocalSettings.Keys.ShowTraceForm, ChkShowTraceForm.Checked.ToString)
            ' DialogResult is set only after every value has been written, so a caller of
            ' ShowDialog sees OK only after a complete save.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox("Your settings could not be saved: " & ex.Message, MsgBoxStyle.OkOnly, Me.Text)
        End Try
    End Sub

End Class
