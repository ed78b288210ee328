' Collects notification emails from finished synchronisations and sends them in one batch.
' AddSynch is called once per synch. It builds an HTML section for each recipient and either
' merges it into one shared message per address (GroupEmails) or queues a message of its own
' (SingleEmails). Send then moves the grouped messages into the single list and sends each one
' through the EmailManager made in the constructor, so every AddSynch call has to come before
' Send.
Option Strict On
Option Explicit On
Option Compare Binary
Imports System.Net.Mail
Imports SydaRa
Imports MagicLibrary
Public Class EmailMessenger
    ''' <summary>
    ''' Keyed by recipient address, so synchs that allow grouping and share a recipient add their
    ''' sections to one message.
    ''' </summary>
    Private GroupEmails As New Dictionary(Of String, MailMessage)
    Private SingleEmails As New List(Of MailMessage)
    ''' <summary>
    ''' Set if any synch asked for email, even one that is later filtered out; Send uses it to
    ''' decide whether a configuration error is worth reporting.
    ''' </summary>
    Private EmailHasBeenRequested As Boolean = False
    Private EmailMgr As EmailManager
    Private EmailSubject As String = ""
    Public Sub New()
        EmailMgr = New EmailManager(True)
        ' An empty admin subject means the subject is worked out for each message in AddSynch.
        EmailSubject = Main.Settings.GetSetting(LocalSettings.Keys.Email_Subject, "")
    End Sub

    Public Sub AddSynch(ByRef Synch As TorteTo.SynchronizeBase)
        EmailHasBeenRequested = EmailHasBeenRequested Or Synch.SendEmail
        ' Nothing is queued when the email manager reports an error, when the synch has email
        ' turned off, or when the results are not significant and the synch only notifies when
        ' results exist.
        If Not EmailMgr.HasError AndAlso Synch.SendEmail AndAlso (Synch.ResultsAreSignificant OrElse Not Synch.OnlySendNotificationIfResultsExist) Then
            If Trim(Synch.EmailAddresses) = "" Then
                Trace.WriteLine("Notification emails will not be sent for '" & Synch.Name & "' until a recipient email has been specified. Please adjust the settings of this item.", "error")
                Return
            End If

            ' Addresses are separated by semicolons. Blank entries, such as one after a trailing
            ' semicolon, are skipped, and a repeated address is taken once.
            For Each Target As String In Synch.EmailAddresses.Split(";"c).Select(Function(A) A.Trim).Distinct
                If Target <> "" Then
                    Dim Message As MailMessage = Nothing
                    If Synch.AlwaysSendSeperateEmail = False Then
                        'See if the email message already exists
                        If GroupEmails.ContainsKey(Target) Then
                            Message = GroupEmails(Target)
                        Else
                            Message = New MailMessage
                        End If
                    Else
                        Message = New MailMessage
                    End If
                    ' The MailAddress constructor throws on a malformed address, and nothing in
                    ' this method catches it, so the exception reaches the caller of AddSynch.
                    If Not Message.To.Contains(New MailAddress(Target)) Then Message.To.Add(New MailAddress(Target))

                    'Set the subject
                    If Message.Subject = "" Then
                        'The subject has not been set yet
                        If EmailSubject <> "" Then
                            'It is specified in admin
                            Message.Subject = EmailSubject
                        Else
                            Message.Subject = Synch.Name
                        End If
                    Else
                        'A subject on the message already exists
                        If EmailSubject <> "" Then
                            Message.Subject = EmailSubject
                        Else
                            ' Reached for a grouped message that already has a section. With no
                            ' admin subject, two synchs mailing the same address first give the
                            ' first synch's name, then this summary subject once the second synch
                            ' is added.
                            Message.Subject = Main.ApplicationName & " Transfer Summary, " & Now.ToString("d MMM yyyy h:mm tt")
                        End If
                    End If

                    'Set the message body
                    With Message
                        ' Body is appended to, so a grouped message gets one bold-titled section
                        ' per synch, in the order AddSynch was called.
                        .Body &= "<b>" & Synch.Name & "</b><br>"
                        If Synch.NotificationPrefix <> "" Then .Body &= Synch.NotificationPrefix & "<br>"
                        ' The synch adds its own content here, between its prefix and its suffix.
                        Synch.AppendNotification(Message)
                        .Body &= "<br><br>"
                        If Synch.NotificationSuffix <> "" Then .Body &= Synch.NotificationSuffix & "<br><br>"

                        ' Assigning by key works both ways: it keeps a message taken from the
                        ' dictionary and adds the entry when the message is new.
                        If Synch.AlwaysSendSeperateEmail = False Then
                            'We can just add it to the email for this target
                            GroupEmails.Item(Target) = Message
                        Else
                            'This synch needs its own email
                            SingleEmails.Add(Message)
                        End If
                    End With
                End If
            Next
        End If
    End Sub
    Public Sub Send()
        'for those items having a target that has but one synch associated
        '       with it, we'll need to send them out individually
        If EmailHasBeenRequested And EmailMgr.HasError Then
            Trace.WriteLine("Your notifications cannot be sent until you have configured your email settings (via the Settings button on the main menu)", "info")
            Return
        End If
        Try
            ' Grouped messages are merged into SingleEmails so that one loop sends everything.
            For Each [Message] As MailMessage In GroupEmails.Values
                SingleEmails.Add([Message])
            Next
            If SingleEmails.Count > 0 Then
                If SingleEmails.Count = 1 Then
                    Trace.WriteLine("Sending notification email...")
                Else
                    Trace.WriteLine("Sending " & SingleEmails.Count & " notification emails...")
                End If
                Dim SendCount As Integer = 0
                For Each [Message] As MailMessage In SingleEmails
                    SendCount += 1
                    ' Each send has its own handler, so a failed message is logged and the rest
                    ' still go out; the outer handler only covers errors outside this loop.
                    Try
                        ' To(0) is the recipient the message was built for, since AddSynch adds
                        ' only its own target address to each message.
                        Trace.WriteLine("Sending " & SendCount & "/" & SingleEmails.Count & " (" & [Message].To(0).Address & ")")
                        EmailMgr.SendEmail([Message])
                    Catch exi As Exception
                        Trace.WriteLine("Could not send email #" & SendCount & ": " & exi.Message, "error")
                    End Try
                Next

                Trace.WriteLine("Emails sent")
            End If
        Catch ex As Exception
            Trace.WriteLine("The email notifications could not be sent: " & ex.Message, "error")
        End Try
    End Sub
End Class
