' Windows Forms dialog that edits one synchronization object held in SynchToEdit, which must be
' set before the form loads because Load reads it at once. Load copies the object's properties
' into the controls, then calls the CheckedChanged handlers directly so enabled and visible states
' match. It also embeds the object's own settings control and fills the log file list. Save
' validates, writes the values back, adds the object's CheckSettings messages, and closes with
' IsSaved set only when no messages were collected. The log area shows, clears, copies and emails
' the Log*.htm files found beside the object's LogFile; a separate button can force-release its
' lock.
Imports System.IO
Imports SydaRa.Text

''' -----------------------------------------------------------------------------
''' <summary>
''' Modify the settings for a sychronization object.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class SettingsForm
    Inherits BaseForm

    ''' <summary>
    ''' Set in Load from SynchToEdit.GetSettingsControl and saved by BtnSave_Click before the shared
    ''' properties are written.
    ''' </summary>
    Private CtlSynchSettings As TorteTo.SettingsControlBase

#Region "member properties"

    ''' <summary>
    ''' Get or set the synchronization object to edit
    ''' </summary>
    Public Property SynchToEdit() As TorteTo.SynchronizeBase

#End Region

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Set to True if an update has been saved
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public IsSaved As Boolean = False

#Region "member events"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Load the forms settings
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub SettingsForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pollDaily As DateTime
        Dim pollInterval As Integer

        Me.TxtName.Text = SynchToEdit.Name
        Me.LblName.Text = SynchToEdit.SynchName
        Me.TxtMaxSynchs.Text = SynchToEdit.RestrictNumberOfSynchsTo.ToString
        Me.ChkRestrictNumberOfSynchs.Checked = SynchToEdit.RestrictNumberOfSynchs
        ' Setting Checked to the value it already has raises no CheckedChanged event, so the
        ' handler is called directly to apply the enabled state; the handlers ignore sender and e.
        Me.ChkRestrictNumberOfSynchs_CheckedChanged(Nothing, Nothing)

        ' A daily time equal to the bare midnight literal (the default Date) together with a zero
        ' interval means no schedule was ever set. In that case it becomes 2000-01-01 00:00, which
        ' differs from the literal, so the daily option is shown. For example, PollDaily default
        ' with PollInterval 0 shows daily at "00":"00", while PollDaily default with PollInterval
        ' 15 shows interval "15".
        pollDaily = SynchToEdit.PollDaily
        pollInterval = SynchToEdit.PollInterval
        If pollDaily = #12:00:00 AM# AndAlso pollInterval = 0 Then
            pollDaily = New Date(2000, 1, 1, 0, 0, 0)
        End If
        If pollDaily <> #12:00:00 AM# Then
            Me.TxtHours.Text = pollDaily.ToString("HH")
            Me.TxtMinutes.Text = pollDaily.ToString("mm")
            Me.RadDaily.Checked = True
        Else
            Me.TxtInterval.Text = pollInterval.ToString
            Me.RadInterval.Checked = True
        End If

        Me.ChkSynchAutomatically.Checked = SynchToEdit.SynchAutomatically
        Me.ChkSynchAutomatically_CheckedChanged(Nothing, Nothing)
        Me.TxtRecipientEmails.Text = SynchToEdit.EmailAddresses
        Me.TxtEmailPrefix.Text = SynchToEdit.NotificationPrefix
        Me.TxtEmailSuffix.Text = SynchToEdit.NotificationSuffix
        If SynchToEdit.AlwaysSendSeperateEmail Then
            Me.RadSendSeperateEmail.Checked = True
        Else
            Me.RadSendGroupEmail.Checked = True
        End If
        Me.ChkUserMustAcknowledgeNotification.Checked = SynchToEdit.ContinueToShowPopupUntilUserAcknowledges
        Me.ChkOnlySendNotificationIfResults.Checked = SynchToEdit.OnlySendNotificationIfResultsExist
        Me.ChkShowPopup.Checked = SynchToEdit.ShowPopup
        Me.ChkSendEmails.Checked = SynchToEdit.SendEmail
        ' Both checkbox values are assigned before either handler runs, because each handler reads
        ' the other checkbox and ChkOnlySendNotificationIfResults.
        Me.ChkShowPopup_CheckedChanged(Nothing, Nothing)
        Me.ChkSendEmails_CheckedChanged(Nothing, Nothing)

        DisplayLockStatus()

        Me.TxtPopupWidth.Text = SynchToEdit.PopupWidth.ToString
        Me.TxtPopupHeight.Text = SynchToEdit.PopupHeight.ToString
        Me.ChkPopupDimensions.Checked = SynchToEdit.ForcePopupDimensions
        ' ChkShowPopup_CheckedChanged already ran this handler before ChkPopupDimensions was
        ' loaded, so it is run again with the real value.
        Me.ChkPopupDimensions_CheckedChanged(Nothing, Nothing)

        Me.CtlSynchSettings = Me.SynchToEdit.GetSettingsControl
        ' The form grows by however much the settings control is larger than TabControl1 and never
        ' shrinks. For example, a 600-wide form with a 500-wide tab control and a 550-wide
        ' settings control becomes 600 - (500 - 550) = 650. A 400-wide control leaves it at 600.
        ' Min and max sizes then fix that size.
        Me.Width = Math.Max(Me.Width - (Me.TabControl1.Width - Me.CtlSynchSettings.Width), Me.Width)
        Me.Height = Math.Max(Me.Height - (Me.TabControl1.Height - Me.CtlSynchSettings.Height), Me.Height)
        Me.MaximumSize = Me.Size
        Me.MinimumSize = Me.Size

        Me.CtlSynchSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        ' If there is only one tab, convert it to a simpler structure
        If Me.CtlSynchSettings.Controls.Count = 1 AndAlso Me.CtlSynchSettings.Controls(0).GetType Is GetType(Crownwood.Magic.Controls.TabControl) Then

            ' The control itself stays parented in a panel that is hidden below, so it is still
            ' owned by the form and its Save still works, while its tab pages are moved out.
            Me.PnlSynchSettings.Controls.Add(Me.CtlSynchSettings)
            With DirectCast(Me.CtlSynchSettings.Controls(0), Crownwood.Magic.Controls.TabControl)
                Do While .TabPages.Count > 0

                    ' The last page is removed each time and inserted at index 1. For pages A, B,
                    ' C this yields C, then B before C, then A before B, so they keep their order
                    ' right after the form's first tab.
                    Dim CurrentTab As Crownwood.Magic.Controls.TabPage = .TabPages(.TabPages.Count - 1)
                    .TabPages.Remove(CurrentTab)
                    Me.TabControl1.TabPages.Insert(1, CurrentTab)
                Loop
            End With
            Me.PnlSynchSettings.Visible = False
            ' The transfer tab is dropped because its content now lives in the moved tabs.
            Me.TabControl1.TabPages.Remove(Me.TabTransfer)
        Else
            Me.TabTransfer.Controls.Add(Me.CtlSynchSettings)
        End If

        Me.TxtName.Focus()

        BindLogFiles()

    End Sub

    ''' <summary>
    ''' The button doubles as the lock status label and is clickable only while the item is locked.
    ''' It is refreshed on load and after a forced unlock.
    ''' </summary>
    Private Sub DisplayLockStatus()
        If Me.SynchToEdit.IsLocked Then
            Me.BtnForceUnlock.Text = "This item is currently locked - click here to force an unlock"
            Me.BtnForceUnlock.Enabled = True
        Else
            Me.BtnForceUnlock.Text = "This item is not currently locked"
            Me.BtnForceUnlock.Enabled = False
        End If
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Enable textboxes based on the radiobutton settings
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub Rad_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadDaily.CheckedChanged, RadInterval.CheckedChanged
        ' Handles both radio buttons, so whichever one changes, exactly the inputs of the checked
        ' option are enabled.
        Me.TxtHours.Enabled = Me.RadDaily.Checked
        Me.TxtMinutes.Enabled = RadDaily.Checked
        Me.TxtInterval.Enabled = Me.RadInterval.Checked
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Bind log files
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub BindLogFiles()
        ' Items are ListViewItems shown by their Text, with each file's full path in Tag. Any
        ' failure, such as a missing log directory, is only traced, and the list is left as it was
        ' at the point of failure.
        Try
            Me.DrpLogFiles.DisplayMember = "Text"
            Me.DrpLogFiles.DropDownStyle = ComboBoxStyle.DropDownList
            Me.DrpLogFiles.Items.Clear()
            Dim LogFileDirectory As New DirectoryInfo(Path.GetDirectoryName(Me.SynchToEdit.LogFile))
            Dim li As ListViewItem
            For Each LogFile As FileInfo In LogFileDirectory.GetFiles("Log*.htm")
                li = New ListViewItem(LogFile.Name)
                li.Tag = LogFile.FullName
                Me.DrpLogFiles.Items.Add(li)
            Next

            ' With no files, a placeholder without a path is shown and clearing is disabled. With
            ' one file, it is loaded straight away. With several, a prompt item is put first so
            ' nothing is shown until the user picks a file.
            If Me.DrpLogFiles.Items.Count = 0 Then
                Me.BtnClearLog.Enabled = False
                Me.DrpLogFiles.Items.Insert(0, New ListViewItem("There are no log files available"))
            ElseIf Me.DrpLogFiles.Items.Count = 1 Then
                SelectedLogFilePath = SydaRa.Conversion.ToText(CType(Me.DrpLogFiles.Items(0), ListViewItem).Tag)
                ShowLogFileHTML()
            ElseIf Me.DrpLogFiles.Items.Count > 1 Then
                Me.DrpLogFiles.Items.Insert(0, New ListViewItem("Select log file..."))
            End If
            ' Changing the selection raises DrpLogFiles_SelectedIndexChanged, which re-reads the
            ' path from item 0's Tag and refreshes the viewer.
            Me.DrpLogFiles.SelectedIndex = 0
        Catch ex As Exception
            Trace.WriteLine("The log files could not be bound: " & ex.ToString, "error")
        End Try
    End Sub

#End Region

#Region "menu events"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Save the changes to this item
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' Only one of these two is assigned below; the other keeps its default (the default Date
        ' or 0). Saving one mode therefore clears the other, which is what Load relies on to
        ' choose the radio button.
        Dim PollDaily As DateTime
        Dim PollInterval As Integer
        Dim sb As StringBuilder

        Try
            ' Collects validation messages; any text in it keeps the dialog open.
            sb = New StringBuilder(vbNewLine, 100, True)

            ' Negative hours or minutes are reset to 0. Values above 23 or 59 make the Date
            ' constructor throw, which ends in the catch message below, before anything after it
            ' is written.
            If SydaRa.Conversion.ToInteger(Me.TxtHours.Text) < 0 Then Me.TxtHours.Text = "0"
            If SydaRa.Conversion.ToInteger(Me.TxtMinutes.Text) < 0 Then Me.TxtMinutes.Text = "0"

            If Me.RadInterval.Checked Then
                PollInterval = SydaRa.Conversion.ToInteger(Me.TxtInterval.Text)
            Else
                PollDaily = New Date(2000, 1, 1, SydaRa.Conversion.ToInteger(Me.TxtHours.Text), SydaRa.Conversion.ToInteger(Me.TxtMinutes.Text), 0)
            End If
            ' Popup size has a floor of 250 by 110; for example, a width of "100" is saved as 250.
            Me.SynchToEdit.PopupWidth = Math.Max(250, SydaRa.Conversion.ToInteger(Me.TxtPopupWidth.Text))
            Me.SynchToEdit.PopupHeight = Math.Max(110, SydaRa.Conversion.ToInteger(Me.TxtPopupHeight.Text))
            Me.SynchToEdit.ForcePopupDimensions = Me.ChkPopupDimensions.Checked

            ' Problems are only collected here, not returned early. The properties below are
            ' written to SynchToEdit even when messages exist, so IsSaved is what tells the caller
            ' that the edit was accepted.
            If Me.ChkRestrictNumberOfSynchs.Checked AndAlso SydaRa.Conversion.ToInteger(Me.TxtMaxSynchs.Text) <= 0 Then
                sb.Append("Please enter the maximum number of synchronizations to activate each time the application runs")
            End If

            If Me.ChkSendEmails.Checked AndAlso Trim(Me.TxtRecipientEmails.Text) = "" Then
                sb.Append("Please specify the email address to send notifications to")
            End If

            Me.TxtName.Text = Trim(Me.TxtName.Text)
            If Me.TxtName.Text = "" Then
                sb.Append("Please enter a name")
            End If

            ' The embedded control saves its part first, so CheckSettings below sees both its
            ' values and the shared ones.
            Me.CtlSynchSettings.Save()

            Me.SynchToEdit.ShowPopup = Me.ChkShowPopup.Checked
            Me.SynchToEdit.ContinueToShowPopupUntilUserAcknowledges = Me.ChkUserMustAcknowledgeNotification.Checked
            Me.SynchToEdit.RestrictNumberOfSynchsTo = SydaRa.Conversion.ToInteger(Me.TxtMaxSynchs.Text)
            Me.SynchToEdit.RestrictNumberOfSynchs = Me.ChkRestrictNumberOfSynchs.Checked
            Me.SynchToEdit.Name = Me.TxtName.Text
            Me.SynchToEdit.PollDaily = PollDaily
            Me.SynchToEdit.PollInterval = PollInterval
            Me.SynchToEdit.SynchAutomatically = Me.ChkSynchAutomatically.Checked
            Me.SynchToEdit.EmailAddresses = Me.TxtRecipientEmails.Text.Trim
            Me.SynchToEdit.AlwaysSendSeperateEmail = Me.RadSendSeperateEmail.Checked
            Me.SynchToEdit.SendEmail = Me.ChkSendEmails.Checked
            Me.SynchToEdit.NotificationPrefix = Me.TxtEmailPrefix.Text
            Me.SynchToEdit.NotificationSuffix = Me.TxtEmailSuffix.Text
            Me.SynchToEdit.OnlySendNotificationIfResultsExist = Me.ChkOnlySendNotificationIfResults.Checked

            ' Object-specific validation runs on the values just written, and its messages join
            ' those gathered above.
            sb.Append(Me.SynchToEdit.CheckSettings)

            If sb.Length > 0 Then
                MsgBox(sb.ToString, MsgBoxStyle.OkOnly, "Transport")
            Else
                Me.IsSaved = True
                Me.Close()
            End If

        Catch ex As Exception
            MsgBox("Your settings could not be processed: " & ex.Message, MsgBoxStyle.OkOnly, "Transport")
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Show the HTML of a log file onscreen
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub ShowLogFileHTML()
        ' Clearing the current log is allowed whenever a path is chosen, even if the file no
        ' longer exists; the viewer is shown only for an existing file.
        If SelectedLogFilePath <> "" Then
            Me.MIClearLog.Enabled = True

            If IO.File.Exists(SelectedLogFilePath) Then
                Me.LogDetails.Url = New Uri(SelectedLogFilePath)
                Me.LogDetails.Visible = True
            Else
                Me.LogDetails.Visible = False
            End If
        Else
            Me.MIClearLog.Enabled = False
            Me.LogDetails.Visible = False
        End If
    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Don't save any updates
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.IsSaved = False
        Me.Close()
    End Sub

#Region "toggle checkboxes"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Hide/show options for synchronizing automatically
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ChkSynchAutomatically_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSynchAutomatically.CheckedChanged
        ' Scheduling options are hidden, not just disabled, when automatic synchronization is off.
        Me.PnlSynchAutomatically.Visible = Me.ChkSynchAutomatically.Checked
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Enable/disable email notification controls
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ChkSendEmails_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSendEmails.CheckedChanged
        Me.PHEmailDetails.Enabled = Me.ChkSendEmails.Checked
        ' Shared notification options apply to both email and popup, so the same expression is
        ' computed in both checkbox handlers.
        Me.PHNotificationDetails.Enabled = Me.ChkSendEmails.Checked Or Me.ChkShowPopup.Checked
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Enable/disable resynch controls
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ChkRestrictNumberOfSynchs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkRestrictNumberOfSynchs.CheckedChanged
        Me.TxtMaxSynchs.Enabled = Me.ChkRestrictNumberOfSynchs.Checked
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Enable/disable email notification controls
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ChkShowPopup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkShowPopup.CheckedChanged
        ' Both handlers compute this shared panel's state with the same expression, so toggling
        ' either checkbox updates it.
        Me.PHNotificationDetails.Enabled = Me.ChkSendEmails.Checked Or Me.ChkShowPopup.Checked
        Me.ChkPopupDimensions.Enabled = Me.ChkShowPopup.Checked
        ' Popup dimension inputs depend on ChkShowPopup too, so their state is refreshed here.
        ChkPopupDimensions_CheckedChanged(Nothing, Nothing)
        ' The acknowledgement option needs both the popup and the "only if results" setting, and
        ' it is recomputed whenever either changes.
        Me.ChkUserMustAcknowledgeNotification.Enabled = Me.ChkShowPopup.Checked And Me.ChkOnlySendNotificationIfResults.Checked
    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Enable/disable email notification controls
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub ChkOnlySendNotificationIfResults_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkOnlySendNotificationIfResults.CheckedChanged
        Me.ChkUserMustAcknowledgeNotification.Enabled = Me.ChkShowPopup.Checked And Me.ChkOnlySendNotificationIfResults.Checked
    End Sub

    Private Sub ChkPopupDimensions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkPopupDimensions.CheckedChanged
        ' Enabled only when a popup is shown and custom dimensions are requested.
        Me.PnlPopupDimensions.Enabled = Me.ChkPopupDimensions.Checked And Me.ChkShowPopup.Checked
    End Sub

#End Region

#Region "logfile processing"

    Private Sub BtnClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClearLog.Click
        ' Shows the clear menu (current log or all logs) just inside the button's top-left corner.
        Me.CMClearMenu.Show(Me.BtnClearLog, New Point(10, 10))
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clear the active log
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub MIClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIClearLog.Click
        If SelectedLogFilePath = "" Then Return

        Try
            If MsgBox("Are you sure you wish to clear the activity log for this item?", MsgBoxStyle.OkCancel, "Clear Activity Log?") = MsgBoxResult.Cancel Then Exit Sub


            ' The path is emptied only after a successful delete, so on failure the message below
            ' can still show it.
            File.Delete(SelectedLogFilePath)
            SelectedLogFilePath = ""
            Me.ShowLogFileHTML()
        Catch ex As Exception
            MsgBox("The activity log could not be cleared: " & ex.Message & "." & vbCrLf & vbCrLf & "You may manually clear the activity log by deleting the file at '" & SelectedLogFilePath & "'", MsgBoxStyle.OkOnly, "Could not clear log")
        End Try
        ' The list is rebuilt whether or not the delete worked, so it reflects what is on disk.
        BindLogFiles()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Clear all logs
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub MIClearAllLogs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIClearAllLogs.Click
        If MsgBox("Are you sure you wish to remove all activity logs for this item?", MsgBoxStyle.OkCancel, "Clear Activity Log?") = MsgBoxResult.Cancel Then Exit Sub

        Dim CouldNotClearLogs As Boolean = False
        Dim LogFileName As String

        ' Goes through every listed item; items without a path, such as placeholders, are skipped.
        ' A failed delete is only recorded, so the rest are still attempted and one message covers
        ' all failures.
        For Each li As ListViewItem In Me.DrpLogFiles.Items
            Try
                LogFileName = SydaRa.Conversion.ToText(li.Tag)
                If LogFileName <> "" AndAlso File.Exists(LogFileName) Then
                    File.Delete(LogFileName)
                End If
            Catch
                CouldNotClearLogs = True
            End Try
        Next

        ' The message points to the whole log directory rather than to single files.
        If CouldNotClearLogs Then MsgBox("The activity log could not be cleared, but you may clear it manually by deleting the log files at '" & Path.GetDirectoryName(Me.SynchToEdit.LogFile) & "'", MsgBoxStyle.OkOnly, "Could not clear log")
        BindLogFiles()
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Copy the current log to the clipboard
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub BtnCopyLogToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopyLogToClipboard.Click
        Try
            ' Copies the HTML currently loaded in the viewer, not a file read from disk.
            Clipboard.SetDataObject(Me.LogDetails.DocumentText)
            MessageBox.Show("The log has been copied to your clipboard and you may use the Paste (Ctl-V) function to insert it into your other software", "Log Copied", MessageBoxButtons.OK)
        Catch ex As Exception
            MessageBox.Show("Sorry, the log may not have copied. Please try copying manually by clicking your cursor in the box above, pressing Ctl-A on your keyboard to select all the text, then pressing Ctl-C to copy.", "Copy Failed", MessageBoxButtons.OK)
        End Try
    End Sub

#End Region

#Region "admin"

    Private Sub BtnForceUnlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnForceUnlock.Click
        Try
            If MessageBox.Show("Releasing this lock may allow concurrent access to this item, which could result in your application hanging or, depending on the synchronization type, duplicate records being created." & vbNewLine & vbNewLine & "Are you sure you wish to release this lock?", "Unlock Item", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then Exit Sub

            ' If the unlock throws, the message below names LockFileName so the lock can be
            ' removed by hand.
            Me.SynchToEdit.UnlockSynch(True)

            DisplayLockStatus()
        Catch ex As Exception
            MessageBox.Show("Sorry, the item could not be unlocked. Please try unlocking manually by deleting the file at '" & Me.SynchToEdit.LockFileName & "'", "Unlock Failed", MessageBoxButtons.OK)
        End Try
    End Sub

#End Region

#Region "log email"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Send an email to the admin
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Sub BtnEmailLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnEmailLog.Click
        Dim SmtpServer As String
        Dim FromAddress As String
        ' The recipient defaults to the last address used and falls back to the admin address.
        Dim EmailTo As String = Main.Settings.GetSetting(LocalSettings.Keys.LastLogFileEmailedTo, "")

        If EmailTo = "" Then
            EmailTo = Main.Settings.GetSetting(LocalSettings.Keys.AdminEmail, "")
        End If

        SmtpServer = Main.Settings.GetSetting(LocalSettings.Keys.Email_SmtpServer, "")
        FromAddress = Main.Settings.GetSetting(LocalSettings.Keys.Email_FromAddress, "")

        ' Both the SMTP server and the sender address are required before asking for a recipient.
        If SmtpServer = "" Or FromAddress = "" Then
            MessageBox.Show("Before using this function you must specify your global mail settings", "Invalid Mail Server", MessageBoxButtons.OK)
            Exit Sub
        End If

        ' InputBox returns an empty string on cancel, which ends the method here.
        EmailTo = InputBox("What email address would you like to send this to?", "Email Log File", EmailTo)
        If EmailTo = "" Then Exit Sub

        ' Semicolon-separated addresses are sent one message each, and blank entries are skipped.
        ' For example, "a@x; ;b@y" sends two mails. A failure for one address is reported and the
        ' loop moves on.
        For Each CurrentEmailAddress As String In EmailTo.Split(";"c)
            CurrentEmailAddress = CurrentEmailAddress.Trim
            If CurrentEmailAddress <> "" Then
                Try
                    Cursor.Current = Cursors.WaitCursor

                    Using MailObj As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage(FromAddress, CurrentEmailAddress)
                        MailObj.IsBodyHtml = True
                        MailObj.Subject = Main.ApplicationName & " Log File"
                        ' The log HTML is wrapped in a div that sets its font for the mail body.
                        MailObj.Body = "<div style=""font-size:12px;font-family:tahoma, arial, verdana;"">" & Me.LogDetails.DocumentText & "</div>"

                        Using sc As System.Net.Mail.SmtpClient = New System.Net.Mail.SmtpClient(SmtpServer)
                            sc.Send(MailObj)
                        End Using
                    End Using
                    Trace.WriteLine("Log file sent to '" & CurrentEmailAddress & "'")
                Catch ex As Exception
                    MessageBox.Show("Sorry, your mail could not be sent to '" & CurrentEmailAddress & "': " & ex.Message, "Mail Failed", MessageBoxButtons.OK)
                    Trace.WriteLine("The log file could not be mailed to '" & CurrentEmailAddress & "': " & ex.ToString, "error")
                Finally
                    Cursor.Current = Cursors.Default
                End Try
            End If
        Next

        ' The whole entered string is remembered as the next default, even if some sends failed.
        Main.Settings.SetSetting(LocalSettings.Keys.LastLogFileEmailedTo, EmailTo)

    End Sub

#End Region

    ''' <summary>
    ''' Path of the log shown in the viewer, set from the list selection and by BindLogFiles; empty
    ''' means nothing is shown and clearing the current log does nothing.
    ''' </summary>
    Dim SelectedLogFilePath As String = ""
    Private Sub DrpLogFiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpLogFiles.SelectedIndexChanged
        ' The prompt and placeholder items carry no path, so choosing them hides the viewer.
        SelectedLogFilePath = SydaRa.Conversion.ToText(CType(Me.DrpLogFiles.SelectedItem, ListViewItem).Tag)
        Me.ShowLogFileHTML()
    End Sub

#End Region

End Class
