' Sends mail through an SMTP server whose host, port, credentials and sender address are read from
' the application's settings when an instance is built. The constructor records a missing sender
' or server in HasError and ErrorMessage rather than throwing, and neither send method consults
' them, so callers check them first. The string overload checks recipients, builds a MailMessage
' and hands it to the MailMessage overload, which may wrap the body in an HTML page, fills in a
' default sender and does the actual send.
Imports System.Net.Mail
Imports SydaRa

Public Class EmailManager

  Dim SMTPServer As String = ""
  Dim SMTPUserName As String = ""
  Dim SMTPPassword As String = ""
  Dim SMTPPort As Integer = 0
  Dim Sender As String = ""
  Dim CreateHTMLBody As Boolean = True

  Private _HasError As Boolean = False
  Private _ErrorMessage As String = ""

  Public ReadOnly Property HasError() As Boolean
    Get
      Return _HasError
    End Get
  End Property

  Public ReadOnly Property ErrorMessage() As String
    Get
      Return _ErrorMessage
    End Get
  End Property

  Public Sub New(Optional ByVal CreateHTMLBody As Boolean = True)
    MyBase.New()
    Me.CreateHTMLBody = CreateHTMLBody
    Dim sb As New Text.StringBuilder(vbCrLf, 100, True)

    SMTPUserName = Main.Settings.GetSetting(LocalSettings.Keys.Email_SmtpUserName, "")
    SMTPPassword = Main.Settings.GetSetting(LocalSettings.Keys.Email_SmtpPassword, "")
    SMTPPort = Conversion.ToInteger(Main.Settings.GetSetting(LocalSettings.Keys.Email_SmtpPort, ""))

    Sender = Main.Settings.GetSetting(LocalSettings.Keys.Email_FromAddress, "")
    If Sender = "" Then
      sb.Append("The 'sender' email address has not been specified")
    End If

    SMTPServer = Main.Settings.GetSetting(LocalSettings.Keys.Email_SmtpServer, "")
    If SMTPServer = "" Then
      sb.Append("The SMTP server has not been specified")
    End If

    ' Both checks can append, so one ErrorMessage may report both problems.
    If sb.Length > 0 Then
      _HasError = True
      _ErrorMessage = sb.ToString
    End If

  End Sub

  Public Sub SendEmail(ByVal Msg As MailMessage)

    ' Only carriage returns become <br/>, so each CR LF pair leaves a line feed after the break,
    ' which HTML rendering ignores.
    If CreateHTMLBody Then
      Msg.Body = "<html>" &
      "<title>" & Main.ApplicationName & " " & Msg.Subject & "</title>" &
      "<body>" &
        "<span style=""font-family:arial;font-size:10pt"">" &
          Msg.Body.Replace(vbCr, "<br/>") &
        "</span>" &
      "</body>" &
      "</html>"
    End If

    ' Set even when no wrapping happened, so a caller's body is always treated as HTML.
    Msg.IsBodyHtml = True

    If Msg.From Is Nothing Then
      Msg.From = New MailAddress(Sender)
    End If

    Using smtp As New System.Net.Mail.SmtpClient(SMTPServer)

      ' Credentials are attached if either value is set, for example a user name with an empty
      ' password.
      If SMTPUserName <> "" Or SMTPPassword <> "" Then
        smtp.Credentials = New System.Net.NetworkCredential(SMTPUserName, SMTPPassword)
      End If

      ' Zero leaves the SmtpClient's own default port in place.
      If SMTPPort <> 0 Then smtp.Port = SMTPPort

      Try
        smtp.Send(Msg)
      Catch ex As Exception
        ' The new exception keeps only the original message text.
        Throw New Exception("Your mail could not be sent: " & ex.Message)
      End Try
    End Using

  End Sub

  Public Sub SendEmail(ByVal Subject As String, ByVal Body As String, Optional ByVal Recipients As String = "")

    Dim sb As New Text.StringBuilder(vbCrLf, 100, True)

    ' An empty recipient list falls back to the AdminEmail setting; if that is blank too, the send
    ' is refused.
    If Recipients = "" Then
      Recipients = Main.Settings.GetSetting(LocalSettings.Keys.AdminEmail, "")
    End If

    If Recipients = "" Then
      sb.Append("No recipient email addresses have been specified")
    End If

    If sb.Length > 0 Then
      Throw New Exception("Your email could not be sent: " & vbCrLf & sb.ToString)
    End If

    Dim msg As New MailMessage()

    msg.From = New MailAddress(Sender)
    msg.Subject = Subject

    msg.IsBodyHtml = True

    Dim rec As String
    ' Entries are separated by semicolons and blank ones are skipped, so two addresses with an
    ' empty entry between them give two recipients.
    For Each rec In Recipients.Split(";"c)
      rec = rec.Trim
      If rec <> "" Then msg.To.Add(New MailAddress(rec))
    Next

    msg.Body = Body

    SendEmail(msg)

  End Sub

End Class
