Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports TorteTo
Imports DataTransportAgent
Imports FileSynchLibrary.synchronizeFiles

''' <summary>
''' Part 006: the notifications after a run (popup, email, error notices) and the program's own
''' services (trace, logs, configuration, update check), on the loopback hosts: Debian's Python SMTP
''' server (smtpd's DebuggingServer, which prints each message it receives) and the stand-in server
''' of stubs/Server for the update check. Set up as ConsoleTests (MainTestBase).
''' </summary>
<Collection("Main")>
Public Class NotificationTests
    Inherits MainTestBase

    ''' <summary>
    ''' The shared, non-public FrmPopup field of Main is read by reflection, so the tests check the
    ''' one popup instance that the runs show and hide.
    ''' </summary>
    Private ReadOnly Popup As PopupForm = CType(GetType(Main).GetField("FrmPopup", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), PopupForm)

    Public Sub New()
        ' As Initialise does: the errors are collected, and the popup's window exists before a run
        ' shows it from the worker thread (FrmPopup.Invoke).
        Trace.Listeners.Add(Main.ErrorTrace)
        ' Show followed by Hide creates the window handle that Invoke needs, and each test starts
        ' with the popup hidden.
        Popup.Show()
        Popup.Hide()
    End Sub

    Public Overrides Sub Dispose()
        ' Each test gets a new instance of this class, so without this removal ErrorTrace would be
        ' added to Trace.Listeners once more for every test.
        Trace.Listeners.Remove(Main.ErrorTrace)
        ' As its close button does, so that its fade-out timer has nothing left to do.
        Popup.FadeOut()
        ' ToList copies the open error windows first, because closing a form changes
        ' Application.OpenForms while it is being enumerated.
        For Each F As Form In Application.OpenForms.OfType(Of ErrorForm).ToList()
            F.Close()
        Next
        MyBase.Dispose()
    End Sub

#Region "Helpers"

    ''' <summary>A message as the SMTP server printed it: its header lines and its body.</summary>
    Private Class Mail
        Public ReadOnly Headers As New List(Of String)
        Public Body As String = ""
        ''' <summary>
        ''' Header names are matched without regard to case, and the first matching line wins. For
        ''' example, "Subject: Nightly transfers" with Name "Subject" gives "Nightly transfers".
        ''' Nothing is returned when no header has that name.
        ''' </summary>
        Public Function Header(ByVal Name As String) As String
            Dim L As String = Headers.FirstOrDefault(Function(H) H.StartsWith(Name & ": ", StringComparison.OrdinalIgnoreCase))
            Return If(L Is Nothing, Nothing, L.Substring(Name.Length + 2))
        End Function
    End Class

    ''' <summary>Debian's Python SMTP server on 127.0.0.1 (a free port unless given), stopped on Dispose.</summary>
    Private Class SmtpHost
        Implements IDisposable
        Public ReadOnly Port As Integer
        Private ReadOnly Host As HostProcess
        Private ReadOnly Output As New List(Of String)

        Public Sub New(Optional ByVal Port As Integer = 0)
            ' A port of 0 means any free port. The port-25 test passes 25 because the mail
            ' settings there must use the standard port.
            Me.Port = If(Port = 0, FreePort(), Port)
            ' -u turns off Python's output buffering, so each printed line reaches
            ' OutputDataReceived as soon as it is printed. The smtpd DebuggingServer prints each
            ' received message to standard output instead of delivering it.
            Host = New HostProcess(Python, "-u -m smtpd -n -c DebuggingServer 127.0.0.1:" & Me.Port, "")
            ' Output is filled on the process's reader thread and read by Parse on the test
            ' thread, so both sides take the same lock. A Nothing in Data marks the end of the
            ' stream and is skipped.
            AddHandler Host.Proc.OutputDataReceived, Sub(S, E)
                                                         If E.Data Is Nothing Then Return
                                                         SyncLock Output
                                                             Output.Add(E.Data)
                                                         End SyncLock
                                                     End Sub
            ' The asynchronous read is started only after the handler is attached, so the server's
            ' first lines reach the handler.
            Host.Proc.BeginOutputReadLine()
            Listening(Host, Me.Port, "The SMTP server")
        End Sub

        ''' <summary>The messages received, once there are at least Expected of them.</summary>
        Public Function Received(ByVal Expected As Integer) As List(Of Mail)
            ' Parse is polled until enough complete messages have arrived, with 10 passed as the
            ' limit to WaitFor. The result of WaitFor is not checked here, so too few messages
            ' show up in the caller's count assertions instead.
            WaitFor(Function() Parse().Count >= Expected, 10)
            ' A message that should not come would have come by now: each run sends before it ends.
            Threading.Thread.Sleep(200)
            Return Parse()
        End Function

        ''' <summary>
        ''' Every call parses the whole output again. A message is returned only once its END marker
        ''' has been printed, so a message still being printed is not counted.
        ''' </summary>
        Private Function Parse() As List(Of Mail)
            Dim Ret As New List(Of Mail)
            Dim M As Mail = Nothing
            Dim InHeaders As Boolean = False
            SyncLock Output
                For Each Line As String In Output
                    If Line = "---------- MESSAGE FOLLOWS ----------" Then
                        M = New Mail
                        InHeaders = True
                    ElseIf Line = "------------ END MESSAGE ------------" Then
                        ' An END marker without an open message is skipped instead of adding an
                        ' empty Mail.
                        If M IsNot Nothing Then Ret.Add(M)
                        M = Nothing
                    ElseIf M IsNot Nothing AndAlso Line.StartsWith("b") Then
                        ' Each line is printed as Python bytes: b'...'
                        Dim T As String = Line.Substring(2, Line.Length - 3).Replace("\'", "'").Replace("\\", "\")
                        ' Each line looks like b'...'. Removing the first two characters and the
                        ' last one, then undoing the \' and \\ escapes, turns b'Subject: Hi' into
                        ' Subject: Hi. The first empty line after the start marker ends the
                        ' headers, as in an RFC 5322 message.
                        If InHeaders AndAlso T = "" Then
                            InHeaders = False
                        ElseIf InHeaders AndAlso (T.StartsWith(" ") OrElse T.StartsWith(vbTab)) AndAlso M.Headers.Count > 0 Then
                            ' A header line that starts with a space or tab continues the previous
                            ' header. It is joined to it with one space, so a long To or Subject
                            ' value compares as one string.
                            M.Headers(M.Headers.Count - 1) &= " " & T.Trim
                        ElseIf InHeaders Then
                            M.Headers.Add(T)
                        Else
                            ' Every line after the blank line belongs to the body and gets a line
                            ' feed, so body assertions can use (?s) patterns across lines.
                            M.Body &= T & vbLf
                        End If
                    End If
                Next
            End SyncLock
            Return Ret
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Host.Dispose()
        End Sub
    End Class

    ''' <summary>Enters the mail settings in the Configuration form and saves them.</summary>
    Private Shared Sub ConfigureMail(ByVal Port As Integer, Optional ByVal Subject As String = "", Optional ByVal Admin As String = "")
        ' The values go through the real settings form and its Save button, so they are stored the
        ' way a user would store them.
        Using F As New AppSettingsForm
            Member(Of TextBox)(F, "TxtSmtpServer").Text = "127.0.0.1"
            Member(Of TextBox)(F, "TxtSmtpPort").Text = CStr(Port)
            Member(Of TextBox)(F, "TxtFromAddress").Text = "agent@example.test"
            Member(Of TextBox)(F, "TxtSubject").Text = Subject
            Member(Of TextBox)(F, "TxtAdminEmail").Text = Admin
            ' The error notification is switched on only when an administrator address is given,
            ' which the error test relies on.
            Member(Of CheckBox)(F, "ChkSendNotificationOnError").Checked = Admin <> ""
            Click(F, "BtnSave")
        End Using
    End Sub

    ''' <summary>A file transport (see AddTransport) that emails its result and is due to run.</summary>
    Private Function AddMailingTransport(ByVal Name As String, ByVal Recipients As String) As SynchronizeFiles
        ' The transport comes from AddTransport. These settings make it send its result by email,
        ' with a prefix made from its name that the tests then search for in bodies and popups.
        ' ForceSynch makes it run even when it is not due.
        Dim S As SynchronizeFiles = AddTransport(Name)
        S.SendEmail = True
        S.EmailAddresses = Recipients
        S.NotificationPrefix = Name & " says:"
        S.ForceSynch = True
        Return S
    End Function

    Private Shared Sub Run()
        ' Every test sets ForceSynch again before each further Run, so forcing a transport is not
        ' expected to last beyond one run.
        RunAndWait(Sub() Main.SynchronizeSystem(False))
    End Sub

    Private ReadOnly Property PopupText As String
        Get
            ' The popup shows its text in a WebBrowser control, which is found by its member name.
            Return Member(Of AxSHDocVw.AxWebBrowser)(Popup, "WebBrowser").Text
        End Get
    End Property

#End Region

    <Fact>
    Public Sub ARunWithTwoSignificantTransportsSendsOneMergedEmailAndOnePopup()
        Using Smtp As New SmtpHost
            ConfigureMail(Smtp.Port, "Nightly transfers")
            Dim A As SynchronizeFiles = AddMailingTransport("First", "ops@example.test")
            Dim B As SynchronizeFiles = AddMailingTransport("Second", "ops@example.test")
            A.ShowPopup = True
            B.ShowPopup = True
            ' Both transports have the same recipient, so their results are expected to merge into
            ' exactly one email. Received(1) waits for it, and Assert.Single fails if a second
            ' email also arrived.
            Run()
            ' The configured server, port, sender and subject are those of the email.
            Dim M As Mail = Assert.Single(Smtp.Received(1))
            Assert.Equal("ops@example.test", M.Header("To"))
            Assert.Equal("agent@example.test", M.Header("From"))
            Assert.Equal("Nightly transfers", M.Header("Subject"))
            ' (?s) lets .* run across line breaks, and the pattern also fixes the order: First's
            ' result comes before Second's.
            Assert.Matches("(?s)First says:.*One item was synchronized.*Second says:.*One item was synchronized", M.Body)
            Assert.True(Popup.Visible)
            Assert.Matches("(?s)First says:.*One item was synchronized.*Second says:.*One item was synchronized", PopupText)
            ' The tray's "Show last Popup" shows it again once it has gone.
            Popup.FadeOut()
            ' FadeOut is expected to hide the popup at once. ReshowPopup must then bring back the
            ' last content, not an empty window.
            Assert.False(Popup.Visible)
            Main.ReshowPopup()
            Assert.True(Popup.Visible)
            Assert.Contains("Second says:", PopupText)
            ' Each transport's monthly log has its own run.
            Assert.Contains("Synchronizing First", File.ReadAllText(A.LogFile))
            ' A's log must not contain Second's run, which shows that each transport writes to its
            ' own log file.
            Assert.DoesNotContain("Synchronizing Second", File.ReadAllText(A.LogFile))
        End Using
    End Sub

    <Fact>
    Public Sub APopupLeftAloneFadesOutAndTheNextRunShowsItAgain()
        Dim A As SynchronizeFiles = AddTransport("First")
        A.ShowPopup = True
        A.ForceSynch = True
        ' It fades out after 15 seconds; here after half a second.
        Dim FadeOutTimer As System.Timers.Timer = Member(Of System.Timers.Timer)(Popup, "FadeOutTimer")
        FadeOutTimer.Interval = 500
        Try
            Run()
            Assert.True(Popup.Visible)
            Assert.True(WaitFor(Function() Not Popup.Visible, 10))
            ' A new file in the source folder gives the second run a result, so the popup has
            ' something new to show.
            File.WriteAllText(Path.Combine(A.SourceDirectory, "b.txt"), "b")
            A.ForceSynch = True
            Run()
            Assert.True(Popup.Visible)
        Finally
            FadeOutTimer.Interval = 15000
        End Try
    End Sub

    <Fact>
    Public Sub ARunWithTheTraceWindowOnShowsItAndEnds()
        Using Config As New AppSettingsForm
            Member(Of CheckBox)(Config, "ChkShowTraceForm").Checked = True
            Click(Config, "BtnSave")
        End Using
        Dim A As SynchronizeFiles = AddTransport("First")
        ' 150 files are added here. The expected 151 at the end counts these plus the single item
        ' that each transport from AddTransport synchronizes in the other tests.
        For N As Integer = 1 To 150
            File.WriteAllText(Path.Combine(A.SourceDirectory, "f" & N & ".txt"), CStr(N))
        Next
        Dim F As ViewSynchsForm = OpenConsole()
        SelectOnly(F, A)
        ' The trace window is made on this, the UI thread, as every window is.
        Dim Shown As Boolean = False
        Click(F, "MIRunNow")
        Assert.True(WaitFor(Function()
                                ' A TraceForm whose InvokeRequired is False was created on this
                                ' thread. Shown stays True once it has been seen, because the
                                ' window may close before the run ends. The wait ends when
                                ' Main.SystemWorking turns False.
                                Shown = Shown OrElse Application.OpenForms.OfType(Of TraceForm).Any(Function(T) Not T.InvokeRequired)
                                Return Not Main.SystemWorking
                            End Function))
        Assert.True(Shown)
        Assert.Equal(151, Directory.GetFiles(A.DestinationDirectory).Length)
    End Sub

    <Fact>
    Public Sub AnErrorIsMailedToTheAdministratorOnceAndListedInTheErrorLog()
        Using Smtp As New SmtpHost
            ConfigureMail(Smtp.Port, Admin:="admin@example.test")
            Dim A As SynchronizeFiles = AddTransport("First")
            Dim Source As String = A.SourceDirectory
            Dim Destination As String = A.DestinationDirectory
            Dim F As ViewSynchsForm = OpenConsole()
            ' An empty source directory makes the run fail with the error that the mail body is
            ' checked for.
            A.SourceDirectory = ""
            A.ForceSynch = True
            Run()
            Dim First As Mail = Assert.Single(Smtp.Received(1))
            Assert.Equal("admin@example.test", First.Header("To"))
            Assert.StartsWith("Data Transport Agent Error Notification, ", First.Header("Subject"))
            Assert.Contains("No source directory has been specified", First.Body)
            ' The console shows that errors were logged.
            Assert.True(Member(Of Control)(F, "BtnErrorLog").Visible)

            ' The next run mails its own error only, and a run without errors mails nothing.
            A.SourceDirectory = Source
            ' The second run fails on the destination instead, and the third run below has both
            ' folders and so no error.
            A.DestinationDirectory = ""
            A.ForceSynch = True
            Run()
            A.DestinationDirectory = Destination
            A.ForceSynch = True
            Run()
            ' Three runs give two emails: one for each failing run and none for the clean run.
            Dim Mails As List(Of Mail) = Smtp.Received(2)
            Assert.Equal(2, Mails.Count)
            Assert.Contains("No destination directory has been specified", Mails(1).Body)
            ' The second email holds only its own error, so an error must be cleared once it has
            ' been mailed, yet kept in the error log listed below.
            Assert.DoesNotContain("No source directory", Mails(1).Body)

            Click(F, "BtnErrorLog")
            Dim Log As ErrorForm = Application.OpenForms.OfType(Of ErrorForm).Single
            ' The second column of each row holds the error text. The log must list both errors in
            ' the order they happened.
            Dim Listed As String() = Member(Of ListView)(Log, "LstErrors").Items.Cast(Of ListViewItem).Select(Function(LI) LI.SubItems(1).Text).ToArray()
            Assert.Equal({"No source directory has been specified", "No destination directory has been specified"}, Listed)
        End Using
    End Sub

    <Fact>
    Public Sub TheUpdateCheckAsksTheStandInServerAndRecordsTheCheck()
        ' The tests' .config points the update check at port 8089.
        Using Server As HostProcess = StartDtaServer("--port 8089")
            ' The server answers the update check with the contents of this file. 99.1 is taken to
            ' be newer than the program's own version.
            Dim Latest As String = Path.Combine(Server.Folder, "latestversion.txt")
            File.WriteAllText(Latest, "99.1" & vbLf)
            Dim Said As New List(Of String)
            ' WithDialogs runs the first action and hands each dialog it opens to the second one.
            ' Both checks happen inside the same dialog, before it is closed.
            WithDialogs(Sub() Main.OnCheckForUpdates(Nothing),
                        Sub(D)
                            Said.Add(Member(Of Label)(D, "LblResult").Text)
                            ' Once the file holds the program's own version, pressing the check
                            ' button again must make the same dialog report that it is up to date.
                            File.WriteAllText(Latest, Application.ProductVersion)
                            Click(D, "BtnCheck")
                            Said.Add(Member(Of Label)(D, "LblResult").Text)
                            D.Close()
                        End Sub)
            Assert.Equal("A newer version (99.1) is available. Your version is " & Application.ProductVersion & ".", Said(0))
            Assert.Equal("You have the latest version (" & Application.ProductVersion & ").", Said(1))
            ' The tray's monthly reminder reads the date of the check back.
            Assert.Equal(Date.Today, SydaRa.Conversion.ToDate(Main.Settings.GetSetting(LocalSettings.Keys.WhenUpdatesLastChecked, "")).Date)
        End Using
    End Sub

    <Fact>
    Public Sub TheTracePaneAndATransportLogAreEmailedThroughPort25()
        ' Port 25 is bound explicitly, because this test needs the standard SMTP port rather than
        ' a free one.
        Using Smtp As New SmtpHost(25)
            ConfigureMail(25)
            Dim A As SynchronizeFiles = AddTransport("First")
            Dim F As ViewSynchsForm = OpenConsole()
            SelectOnly(F, A)
            ' The run is started from the console's Run Now menu item, not by calling Main
            ' directly, so the console's trace pane receives the output.
            RunAndWait(Sub() Click(F, "MIRunNow"))
            Dim Pane As RichTextBox = Member(Of RichTextBox)(F, "TxtTrace")
            Assert.True(WaitFor(Function() Pane.Text.Contains("Synchronizing First")))

            ' "Email this trace information..." on the trace pane's menu.
            WithDialogs(Sub() Click(F, "MIEmailTrace"), TypeIn("ops@example.test; ;dev@example.test"))
            ' The typed list has a blank entry between two semicolons. Two emails are expected,
            ' one for each address that is not blank, in the order they were typed.
            Dim Mails As List(Of Mail) = Smtp.Received(2)
            Assert.Equal({"ops@example.test", "dev@example.test"}, Mails.Select(Function(M) M.Header("To")).ToArray())
            Assert.Equal("Data Transport Agent Log File", Mails(0).Header("Subject"))
            Assert.Contains("Synchronizing First", Mails(0).Body)

            ' "Email administrator" on the transport's Activity Log page.
            WithDialogs(Sub() Click(F, "MIEdit"),
                        Sub(S)
                            Click(S, "BtnEmailLog")
                            Click(S, "BtnCancel")
                        End Sub,
                        TypeIn("admin@example.test"))
            ' The log emailed from the Activity Log page is the third message received. The
            ' address typed into the prompt must also be saved in the settings.
            Assert.Equal("admin@example.test", Smtp.Received(3)(2).Header("To"))
            Assert.Contains("Synchronizing First", Smtp.Received(3)(2).Body)
            Assert.Equal("admin@example.test", Main.Settings.GetSetting(LocalSettings.Keys.LastLogFileEmailedTo, ""))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutNewResultsOnlyTheTransportsThatAlwaysNotifyDoUntilThePopupIsAcknowledged()
        Using Smtp As New SmtpHost
            ConfigureMail(Smtp.Port)
            Dim A As SynchronizeFiles = AddMailingTransport("First", "ops@example.test")
            Dim B As SynchronizeFiles = AddMailingTransport("Second", "dev@example.test")
            A.ShowPopup = True
            A.ContinueToShowPopupUntilUserAcknowledges = True
            ' A has already set OnlySendNotificationIfResultsExist through its mailing setup, so
            ' only B is changed to mail every time.
            B.OnlySendNotificationIfResultsExist = False
            Run()
            ' The popup is hidden here, so that its visibility after the next run shows only what
            ' that run did.
            Popup.Hide()

            ' Nothing new: B mails all the same, and A's popup stays until it is acknowledged.
            A.ForceSynch = True
            B.ForceSynch = True
            Run()
            ' The first run mailed both transports because each synchronized one item. In the
            ' second run nothing was new, so only B mails, which makes 3 in all.
            Dim Mails As List(Of Mail) = Smtp.Received(3)
            Assert.Equal(3, Mails.Count)
            Assert.Equal("dev@example.test", Mails(2).Header("To"))
            Assert.Contains("No items were synchronized", Mails(2).Body)
            Assert.True(Popup.Visible)
            Assert.Contains("No items were synchronized", PopupText)
            Dim Okay As CheckBox = Member(Of CheckBox)(Popup, "ChkOkay")
            Assert.True(Okay.Visible)
            ' Ticking the box and closing the popup must record the acknowledgement on transport
            ' A. Reload reads A back to check that.
            Okay.Checked = True
            Click(Popup, "BtnClose")
            Assert.True(Reload(A).UserHasAcknowledgedResult)

            A.ForceSynch = True
            ' Only A is forced this time. Because its popup was acknowledged and nothing is new,
            ' no popup is shown and the email count stays at 3.
            Run()
            Assert.False(Popup.Visible)
            Assert.True(Traced.Has("The popup notification has been supressed as there are no significant results"))
            Assert.Equal(3, Smtp.Received(3).Count)
        End Using
    End Sub

    <Fact>
    Public Sub ATransportThatAlwaysSendsSeparatelyGetsAnEmailOfItsOwn()
        Using Smtp As New SmtpHost
            ConfigureMail(Smtp.Port)
            Dim A As SynchronizeFiles = AddMailingTransport("First", "ops@example.test")
            AddMailingTransport("Second", "ops@example.test")
            AddMailingTransport("Third", "ops@example.test")
            ' A mails on its own while Second and Third merge, so two emails are expected and not
            ' three.
            A.AlwaysSendSeperateEmail = True
            Run()
            Dim Mails As List(Of Mail) = Smtp.Received(2)
            Assert.Equal(2, Mails.Count)
            ' Without a configured subject, an email of one transport has its name, a merged one is a summary.
            Dim Own As Mail = Mails.Single(Function(M) M.Header("Subject") = "First")
            Assert.DoesNotContain("Second", Own.Body)
            Dim Merged As Mail = Mails.Single(Function(M) M.Header("Subject").StartsWith("Data Transport Agent Transfer Summary, "))
            Assert.Matches("(?s)Second says:.*Third says:", Merged.Body)
            Assert.DoesNotContain("First", Merged.Body)
        End Using
    End Sub

    <Fact>
    Public Sub BlankRecipientsAreSkippedAndARepeatedOneGetsOneCopy()
        Using Smtp As New SmtpHost
            ConfigureMail(Smtp.Port)
            ' The list has a blank entry, a repeated address and a trailing semicolon. Only two
            ' distinct addresses are expected to get mail. Second's single space counts as no
            ' recipient at all and is reported in the trace.
            AddMailingTransport("First", "ops@example.test; ;dev@example.test;ops@example.test;")
            AddMailingTransport("Second", " ")
            Run()
            Dim Mails As List(Of Mail) = Smtp.Received(2)
            Assert.Equal({"ops@example.test", "dev@example.test"}, Mails.Select(Function(M) M.Header("To")).ToArray())
            For Each M As Mail In Mails
                ' Each copy must contain First's result exactly once, so the repeated address must
                ' not add its text twice.
                Assert.Single(Text.RegularExpressions.Regex.Matches(M.Body, "First says:"))
            Next
            Assert.True(Traced.Has("Notification emails will not be sent for 'Second' until a recipient email has been specified"))
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheSkinItsLicencesAndTheDescription()
        ' The title set on the current skin is expected to become the About dialog's caption.
        Main.CurrentSkin.Title = "Acme Transport"
        Dim F As ViewSynchsForm = OpenConsole()
        Dim Shown As New List(Of String)
        Dim Modules As Integer = -1
        WithDialogs(Sub() Click(F, "BtnAbout"),
                    Sub(D)
                        Shown.Add(D.Text)
                        Shown.Add(Member(Of Label)(D, "LblContact").Text)
                        Shown.Add(Member(Of AxSHDocVw.AxWebBrowser)(D, "WebBrowser").Text)
                        Modules = Member(Of ListView)(D, "LstModules").Items.Count
                        D.Close()
                    End Sub)
        Assert.Equal("Acme Transport", Shown(0))
        Assert.Equal("http://www.contoso.example", Shown(1))
        Assert.Matches("^The Contoso Data Transport Agent\s+What is the DTA\?", Shown(2))
        ' The plain skin grants no transport type.
        Assert.Equal(0, Modules)
    End Sub

End Class
