' Runs the agent's process-wide state. It sets up trace listeners, makes sure a skin and at least
' one transport exist, loads the configured synchronizations and schedules them with a one-minute
' timer. When the timer finds synchs that are due, it flags them with ForceSynch and starts a
' worker thread. That thread runs each flagged synch with a temporary per-synch log, collects
' results into email and popup messengers, then sends error notifications. SystemWorking is the
' shared busy flag: setting it clears or requests abort on every synch, and UI entry points refuse
' to start while it is true. Worker threads reach forms only through FrmPopup.Invoke, so
' Initialise must run first.
Imports System.IO
Imports System.Collections.Generic
Imports TorteTo
Imports SydaRa.IO.Trace
Imports SydaRa.Forms
Imports SydaRa.Text
Imports SydaRa.Conversion
Imports DataTransportAgentCommon

Partial Public Module Main

  Public Const MAIN_THREAD_NAME As String = "Main Thread"
  ''' <summary>
  ''' Listener registered in Initialise for the "error" category; its ErrorFound event drives
  ''' OnErrorLogged, and its Errors list feeds the notification email.
  ''' </summary>
  Public WithEvents ErrorTrace As SydaRa.IO.Trace.TraceTypeListener
  ''' <summary>
  ''' Replaced in Initialise by a 60000 ms timer; because the field is WithEvents, reassigning it
  ''' moves the Elapsed handler to the new instance. Elapsed fires on a thread-pool thread, not the
  ''' UI thread.
  ''' </summary>
  Public WithEvents SynchTimer As New System.Timers.Timer
  Public Delegate Sub ErrorLoggedDelegate(ByVal HasError As Boolean)
  Public Delegate Sub SystemWorkingDelegate(ByVal IsWorking As Boolean)
  Private FrmTrace As New TraceForm
  Private FrmSynchs As ViewSynchsForm
  Private LastPopupHTML As String = ""
  Private FrmPopup As New PopupForm
  Private _CurrentSynchs As New ArrayList
  Public Settings As New LocalSettings
  Public FileTrace As SydaRa.IO.Trace.HTMLTraceListener
  ''' <summary>
  ''' Sticky flag: once any error is reported it stays true until a run resets it at its start, so
  ''' SendErrorNotifications only mails after a run that logged an error.
  ''' </summary>
  Private ErrorNotificationRequired As Boolean = False
  ''' <summary>
  ''' Set by the tray and console code to receive error and busy changes; each is checked for
  ''' Nothing before use, so unset callbacks are simply skipped.
  ''' </summary>
  Public SystemTrayErrorLoggedMarshaller As ErrorLoggedDelegate = Nothing
  Public ConsoleFormErrorLoggedMarshaller As ErrorLoggedDelegate = Nothing
  Public SystemTrayWorkingMarshaller As SystemWorkingDelegate = Nothing
  ''' <summary>
  ''' Built once so worker threads can pass them to FrmPopup.Invoke and have the trace form shown or
  ''' hidden on the UI thread.
  ''' </summary>
  Private ShowTraceFormMarshaller As New ShowTraceFormDelegate(AddressOf ShowTraceForm)
  Private HideTraceFormMarshaller As New ShowTraceFormDelegate(AddressOf HideTraceForm)
  Private _LogFile As String = ""
  Private _IsWorking As Boolean
  Private _CurrentSkin As Skin
  Private ShowPopupMarshaller As New ShowPopupDelegate(AddressOf ShowPopup)
  Private Delegate Sub ShowTraceFormDelegate()
  Private Delegate Sub ShowPopupDelegate(ByVal Msg As String, ByVal SynchList As ArrayList, ByVal Width As Integer, ByVal Height As Integer)

  Public Property CurrentSynchs(Optional ByVal AccessBy As String = "") As ArrayList
    Get
      Return _CurrentSynchs
    End Get
    Set(ByVal Value As ArrayList)
      _CurrentSynchs = Value
    End Set
  End Property

  ''' <summary>
  ''' Resolves to a "Log" folder beside the executable's parent directory, creating it if needed.
  ''' The file name carries the day's date in yyyyMMdd form. The path is computed once and cached,
  ''' so a process that runs past midnight keeps writing to the first day's file.
  ''' </summary>
  Public ReadOnly Property LogFile() As String
    Get
      If _LogFile = "" Then
        Dim D As New System.IO.DirectoryInfo(IO.Path.GetDirectoryName(Windows.Forms.Application.ExecutablePath))
        D = D.Parent
        D = New DirectoryInfo(IO.Path.Combine(D.FullName, "Log"))
        If Not D.Exists Then
          D.Create()
        End If
        _LogFile = IO.Path.Combine(D.FullName, "Log" & Date.Now.ToString("yyyyMMdd") & ".htm")
      End If
      Return _LogFile
    End Get
  End Property

  Public ReadOnly Property ConsoleIsOpen() As Boolean
    Get
      ' False until the console form has been created at least once.
      If FrmSynchs Is Nothing Then Return False
      Return FrmSynchs.Visible
    End Get
  End Property

  Public Property SystemWorking() As Boolean
    Get
      Return _IsWorking
    End Get
    Set(ByVal Value As Boolean)
      If FrmSynchs IsNot Nothing AndAlso Not FrmSynchs.IsDisposed Then FrmSynchs.UpdateGUI(Value)
      _IsWorking = Value
      Dim S As SynchronizeBase
      For Each S In CurrentSynchs("System working - setting abort")
        S.AbortRequested = Not Value
      Next
      Try
        If SystemTrayWorkingMarshaller IsNot Nothing Then SystemTrayWorkingMarshaller.Invoke(_IsWorking)
      Catch
      End Try
      If Not _IsWorking Then
        SydaRa.Objects.MemoryManagement.FlushMemory()
      End If
    End Set
  End Property

  Public Property CurrentSkin() As Skin
    Get
      ' Loaded lazily from the SkinName setting, default "Default". If Load yields Nothing, the
      ' next access tries again. Merge problems are reported through Msg and traced as errors
      ' rather than thrown.
      If _CurrentSkin Is Nothing Then
        Dim SkinName As String = Settings.GetSetting(LocalSettings.Keys.SkinName, "Default")
        _CurrentSkin = Skin.Load(SkinName, SkinsForm.SkinDirectory().FullName, True)

        Dim Msg As String = ""
        Skin.MergeIntoMaster(_CurrentSkin, SkinsForm.SkinDirectory().FullName, Msg)
        If Msg <> "" Then Trace.WriteLine(Msg, "error")
      End If
      Return _CurrentSkin
    End Get
    Set(ByVal Value As Skin)
      _CurrentSkin = Value
    End Set
  End Property

  Public ReadOnly Property ApplicationName() As String
    Get
      ' Reads the backing field, not CurrentSkin, so it never triggers a skin load. Before the
      ' skin is loaded, for example when Initialise names the log file, it returns the fixed
      ' default name.
      If _CurrentSkin Is Nothing OrElse _CurrentSkin.ShortName = "" Then
        Return "Data Transport Agent"
      Else
        Return _CurrentSkin.ShortName
      End If
    End Get
  End Property

  ''' <summary>
  ''' Startup gate. It returns False when the app must close: no usable skin after the install
  ''' dialog, or simple mode with no transport after the import dialog. OpenConsoleIfNew is set True
  ''' when either dialog ran, so the caller can show the console to a new user. Synchs are loaded
  ''' here even when the skin was already valid.
  ''' </summary>
  Private Function CheckSkin(ByRef OpenConsoleIfNew As Boolean) As Boolean
    If CurrentSkin Is Nothing OrElse CurrentSkin.AllSkinsHaveExpired Then
      If CurrentSkin IsNot Nothing AndAlso CurrentSkin.AllSkinsHaveExpired Then
        MsgBox("Your current skin has expired, and you will now be prompted to install a new skin", MsgBoxStyle.OkOnly, "Data Transport Agent")
      End If
      Try
        Using F As New SkinsForm("Welcome (Step 1/2) - Install Skin")
          F.StartPosition = FormStartPosition.CenterScreen
          F.PromptForInstall()
          F.ShowDialog()
        End Using
      Catch ex As Exception
        MsgBox("Your skin could not be loaded (" & ex.Message & ")", MsgBoxStyle.OkOnly, "Data Transport Agent")
      End Try
      ' Re-reads CurrentSkin after the dialog so a skin installed by the form is picked up.
      If CurrentSkin Is Nothing OrElse CurrentSkin.AllSkinsHaveExpired Then
        MsgBox("There is still no valid Skin file, and the application will now close", MsgBoxStyle.OkOnly, "Invalid Skin File")
        Return False
      End If
      OpenConsoleIfNew = True
    End If
    LoadSynchs()
    If CurrentSkin.SimpleMode AndAlso CurrentSynchs("check skin 1").Count = 0 Then
      Try
        Using F As New ImportSynchForm("Welcome (Step 2/2) - Install Transport")
          F.StartPosition = FormStartPosition.CenterScreen
          AddHandler F.LoadSynch, AddressOf OnSynchImported
          F.ShowDialog()
        End Using
      Catch ex As Exception

      End Try
      ' A transport imported in the dialog arrives through OnSynchImported, which adds it to
      ' CurrentSynchs, so the count is checked again.
      If CurrentSynchs("check skin 2").Count = 0 Then
        MsgBox("You must install a valid transport before proceeding. The application will now close", MsgBoxStyle.OkOnly, "No transport selected")
        Return False
      End If
      OpenConsoleIfNew = True
    End If
    Return True
  End Function

#Region " Trace form controls "

  Private Sub ShowTraceForm()
    Try
      ' A fresh TraceForm is created for each run, and only when the ShowTraceForm setting is
      ' true.
      If ToBoolean(Settings.GetSetting(LocalSettings.Keys.ShowTraceForm, "False")) Then
        FrmTrace = New TraceForm
        FrmTrace.MaxOpacity = 0.8
        FrmTrace.FadeIn()
      End If
    Catch
    End Try
  End Sub

  Private Sub HideTraceForm()
    Try
      If FrmTrace IsNot Nothing AndAlso Not FrmTrace.IsDisposed Then
        FrmTrace.FadeOut()
      End If
    Catch
    End Try
  End Sub

#End Region

#Region " Synchs "

  ''' <summary>
  ''' Rebuilds the synch list from disk. Existing entries are unhooked from SynchComplete before
  ''' removal so old instances stop calling back. New ones come from the skin's own storage plus any
  ''' extra directories in the OtherSynchsToLinkTo setting, are sorted by display order,
  ''' initialized, and registered through AddSynch.
  ''' </summary>
  Public Sub LoadSynchs()
    If CurrentSynchs() IsNot Nothing AndAlso CurrentSynchs().Count > 0 Then
      Dim I As Integer = 0
      Do While I < CurrentSynchs("load synchs loop start").Count
        Dim Base As SynchronizeBase = CurrentSynchs("load synchs get synch base").Item(I)
        RemoveHandler Base.SynchComplete, AddressOf Synch_SynchComplete
        CurrentSynchs("load synchs - remove existing synch").Remove(Base)
      Loop
      If CurrentSynchs("final clearance 1").Count > 0 Then
        CurrentSynchs("final clearance 1").Clear()
      End If
    End If
    Dim Synchs As ArrayList = Nothing
    Synchs = SynchronizeBase.LoadExistingSynchsFromDisk(CurrentSkin)
    Dim OtherSynch As String = Settings.GetSetting(LocalSettings.Keys.OtherSynchsToLinkTo, "")
    Dim ValidExtraSynchs As New ArrayList
    ' The setting holds one directory per line; splitting on carriage return and trimming also
    ' drops line feeds. Missing or unreadable directories are traced as errors and skipped, not
    ' fatal.
    For Each Synch As String In OtherSynch.Split(Chr(13))
      Synch = Synch.Trim
      If Synch <> "" Then
        Try
          If Directory.Exists(Synch) Then
            Dim D As New DirectoryInfo(Synch)
            ValidExtraSynchs.Add(D)
          Else
            Trace.WriteLine("Your referenced synch '" & Synch & "' does not exist", "error")
          End If
        Catch ex As Exception
          Trace.WriteLine("The system could not load referenced synch '" & Synch & "': " & ex.Message, "error")
        End Try
      End If
    Next
    If ValidExtraSynchs.Count > 0 Then
      Dim DIs As DirectoryInfo() = ValidExtraSynchs.ToArray(GetType(DirectoryInfo))
      Synchs.AddRange(SynchronizeBase.LoadExistingSynchsFromDisk(CurrentSkin, DIs))
    End If
    ' DisplayOrder sorting fixes the order in which the worker later runs synchs.
    Dim SC As New SynchronizeBase.SynchronizeComparer("")
    SC.SortType = SynchronizeBase.SynchronizeComparer.SortTypes.DisplayOrder
    Synchs.Sort(SC)
    Trace.WriteLine("Loading configured synchronizations")
    For Each Synch As SynchronizeBase In Synchs
      Trace.WriteLine("Initializing " & Synch.Name & "...")
      Synch.Initialize()
      AddSynch(Synch, "load synchs - add")
    Next
  End Sub

#End Region

#Region " Dispose "

  ''' <summary>
  ''' Shutdown, reached through Application.ApplicationExit. Setting SystemWorking to False first
  ''' asks any running synch to abort. Each synch is then saved to its StoragePathOnDisk and
  ''' disposed in its own Try, so one failure does not stop the others from being saved.
  ''' </summary>
  Public Sub Dispose()
    Try
      SystemWorking = False
    Catch ex As Exception
    End Try
    Try
      If FrmSynchs IsNot Nothing AndAlso Not FrmSynchs.IsDisposed Then FrmSynchs.Close()
    Catch ex As Exception
    End Try
    Try
      If FrmTrace IsNot Nothing AndAlso Not FrmTrace.IsDisposed Then
        FrmTrace.Close()
      End If
    Catch
    End Try
    For Each Synch As SynchronizeBase In CurrentSynchs("main - dispose")
      Try
        SydaRa.Objects.Serialization.SaveObjectToDisk(Synch, Synch.StoragePathOnDisk, "data")
        Synch.Dispose()
      Catch
      End Try
    Next
    Try
      ' Written before FileTrace is closed so the shutdown line still reaches the log file.
      Trace.WriteLine(Date.Now.ToString("d MMM yyyy h:mm:ss tt") & " - the application has successfully shut down", "info")
      If FileTrace IsNot Nothing Then FileTrace.Close()
    Catch
    End Try
  End Sub

#End Region

#Region " Global exception handling "

  ''' <summary>
  ''' Raised by ErrorTrace. The notification flag is only ever raised here, never lowered, and the
  ''' state is passed on to the console and tray callbacks when they are set.
  ''' </summary>
  Public Sub OnErrorLogged(ByVal HasErrors As Boolean) Handles ErrorTrace.ErrorFound
    ErrorNotificationRequired = ErrorNotificationRequired OrElse HasErrors
    If ConsoleFormErrorLoggedMarshaller IsNot Nothing Then
      ConsoleFormErrorLoggedMarshaller.Invoke(HasErrors)
    End If
    If SystemTrayErrorLoggedMarshaller IsNot Nothing Then
      SystemTrayErrorLoggedMarshaller.Invoke(HasErrors)
    End If
  End Sub

  Public Sub ShowErrorLog()
    Try
      Dim ErrorForm As New ErrorForm
      ErrorForm.Show()
    Catch ex As Exception
      MsgBox("The errors could not be loaded: " & ex.Message, MsgBoxStyle.OkOnly, ApplicationName)
    End Try
  End Sub

  ''' <summary>
  ''' Only logs the exception. Because the trace goes to the "error" category, it also lands in
  ''' ErrorTrace and can trigger notification.
  ''' </summary>
  Public Sub OnUnhandledException(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
    Try
      Dim Ex As Exception = args.ExceptionObject
      Trace.WriteLine("An unhandled exception has occurred: " & Ex.ToString, "error")
    Catch ex As Exception

    End Try
  End Sub

  Private Sub OnApplicationExit(ByVal Obj As Object, ByVal E As EventArgs)
    Dispose()
  End Sub

#End Region

  ''' <summary>
  ''' Every synch in CurrentSynchs goes through here, so each is hooked to Synch_SynchComplete and
  ''' gets a NextSynch before it becomes visible to the timer.
  ''' </summary>
  Public Sub AddSynch(ByVal S As SynchronizeBase, ByVal Msg As String)
    AddHandler S.SynchComplete, AddressOf Synch_SynchComplete
    CalculateNextSynch(S)
    CurrentSynchs(Msg).Add(S)
  End Sub

  Private Sub OnSynchImported(ByVal NewSynch As SynchronizeBase)
    AddSynch(NewSynch, "synch imported")
    CalculateNextSynch(NewSynch)
  End Sub

  ''' <summary>
  ''' Mails the errors logged since the last run. It does nothing unless an error was flagged,
  ''' ErrorTrace has entries, notifications are enabled and an admin address is set. Only entries
  ''' not yet sent go into the HTML table. Each is marked sent while the body is built, before
  ''' delivery is tried. Recipients are separated by semicolons, and each send is wrapped separately
  ''' so one bad address does not stop the rest.
  ''' </summary>
  Private Sub SendErrorNotifications()
    Try
      If Not ErrorNotificationRequired Then Exit Sub
      If ErrorTrace Is Nothing OrElse ErrorTrace.Errors.Count = 0 Then Exit Sub
      If Not ToBoolean(Settings.GetSetting(LocalSettings.Keys.SendNotificationOnError, "False")) OrElse ToText(Settings.GetSetting(LocalSettings.Keys.AdminEmail, "")) = "" Then Exit Sub

      Dim Mailer As New EmailManager(True)
      If Mailer.HasError Then
        Exit Sub
      End If
      Dim SB As New StringBuilder
      SB.Append("<br><br><b>The following errors occurred during the last synchronization routine...</b><br><br><table style=""font-family:arial;font-size:10pt"">")
      For Each E As TraceTypeListener.ErrorLogItem In ErrorTrace.Errors
        If Not E.NotificationSent Then
          SB.Append("<tr valign=top><td style=""width:150px"">" & E.WhenOccurred.ToString("h:mm:ss tt") & "</td>" & _
                    "<td style=""width:500px"">" & E.Message.Replace(Chr(13), "<br/>") & "</td></tr>")
          E.NotificationSent = True
        End If
      Next
      SB.Append("</table>")

      Dim R As String = Settings.GetSetting(LocalSettings.Keys.AdminEmail, "")
      For Each Recipient As String In R.Split(";")
        Recipient = Recipient.Trim
        If Recipient <> "" Then
          Try
            Trace.WriteLine("Sending error notification to " & Recipient)
            Mailer.SendEmail(ApplicationName & " Error Notification, " & _
                                   Date.Now.ToString("d MMM yyyy h:mm:ss tt"), _
                                   SB.ToString, Recipient)
            Trace.WriteLine("Notification sent at " & Date.Now.ToString("d MMM yyyy h:mm:ss tt"))
          Catch ex As Exception
            Trace.WriteLine("The error notification could not be sent to '" & Recipient & "': " & ex.Message, "info")
          End Try
        End If
      Next
    Catch ex As Exception
      Trace.WriteLine("The error notification could not be sent: " & ex.Message, "info")
    End Try
  End Sub

  ''' <summary>
  ''' Order matters. The file log is attached first so later messages are captured. The popup is
  ''' shown and hidden to create its window handle, which FrmPopup.Invoke from worker threads needs.
  ''' The error listener and global handlers are attached before CheckSkin. The timer starts only
  ''' after a skin and synchs exist.
  ''' </summary>
  Public Function Initialise() As Boolean
    Try
      FileTrace = New SydaRa.IO.Trace.HTMLTraceListener(LogFile, 30000, ApplicationName & " Log, " & Date.Now.ToString("d MMM yyyy h:mm tt"))
      Trace.Listeners.Add(FileTrace)
    Catch
    End Try

    FrmPopup.Show()
    FrmPopup.Hide()

    ErrorTrace = New TraceTypeListener("error")
    Trace.Listeners.Add(ErrorTrace)

    AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf OnUnhandledException
    AddHandler Application.ApplicationExit, AddressOf OnApplicationExit

    System.Threading.Thread.CurrentThread.Name = MAIN_THREAD_NAME

    Dim OpenConsoleIfNew As Boolean = False
    If Not CheckSkin(OpenConsoleIfNew) Then Return False

    SynchTimer = New System.Timers.Timer(60000)
    SynchTimer.Start()

    ' Clears abort requests on all loaded synchs and tells the tray the system is idle.
    SystemWorking = False
    If OpenConsoleIfNew Then
      ShowSynchs()
    End If

    Return True
  End Function

  ''' <summary>
  ''' Runs on the UI thread via ShowPopupMarshaller. Size is set before SetPosition, which places
  ''' the form using those dimensions.
  ''' </summary>
  Public Sub ShowPopup(ByVal Html As String, ByVal SynchList As ArrayList, ByVal Width As Integer, ByVal Height As Integer)
    FrmPopup.TopMost = True
    FrmPopup.Width = Width
    FrmPopup.Height = Height
    FrmPopup.SetPosition()
    FrmPopup.MaxOpacity = 0.9
    FrmPopup.SetHTML(Html, SynchList)
    FrmPopup.FadeIn()
  End Sub

  Public Sub ReshowPopup()
    FrmPopup.TopMost = True
    FrmPopup.MaxOpacity = 0.9
    FrmPopup.FadeIn()
  End Sub

  ''' <summary>
  ''' Also clears ForceSynch, so a finished synch is not run again. A daily poll time of 14:30:00 at
  ''' 16:00 gives tomorrow 14:30:00; at 09:00 it gives today 14:30:00. Without a daily time,
  ''' PollInterval 15 at 10:00 gives 10:15. Non-automatic synchs get a fixed past date, which the
  ''' timer ignores because it checks SynchAutomatically first.
  ''' </summary>
  Public Sub CalculateNextSynch(ByVal Synch As SynchronizeBase)
    Synch.ForceSynch = False
    If Not Synch.SynchAutomatically Then
      Synch.NextSynch = #1/1/2000#
    ElseIf Synch.PollDaily <> Date.MinValue Then
      Synch.NextSynch = New Date(Date.Now.Year, Date.Now.Month, Date.Now.Day, _
                               Synch.PollDaily.Hour, Synch.PollDaily.Minute, _
                               Synch.PollDaily.Second)
      If Synch.NextSynch < Date.Now Then
        Synch.NextSynch = DateAdd(DateInterval.Day, 1, Synch.NextSynch)
      End If
    Else
      Synch.NextSynch = DateAdd(DateInterval.Minute, Synch.PollInterval, Date.Now)
    End If
  End Sub

#Region " Process control "

  ''' <summary>
  ''' Starts a worker only when at least one synch has ForceSynch set. SystemWorking is set True on
  ''' the calling thread before the thread starts, so a second call or timer tick sees the system as
  ''' busy.
  ''' </summary>
  Public Sub SynchronizeSystem(ByVal ShowMessage As Boolean)
    If Not AlertSystemWorkingMsg() Then Exit Sub
    Dim Run As Boolean = False
    For Each Synch As SynchronizeBase In CurrentSynchs("main - synch system")
      If Synch.ForceSynch Then
        Run = True
        Exit For
      End If
    Next
    If Not Run Then
      If ShowMessage Then
        Trace.WriteLine("There are no transports pending synchronization", "info")
      End If
    Else
      Try
        SystemWorking = True
        Dim T As New System.Threading.Thread(AddressOf _SynchronizeSystem)
        T.Name = "Synchronize and Update Thread"
        T.Start()
      Catch ex As Exception
        Trace.WriteLine("The transport may not have completed successfully: " & ex.Message, "error")
      End Try
    End If
  End Sub


  ''' <summary>
  ''' Worker body; every form access goes through FrmPopup.Invoke. For each flagged synch, a
  ''' temporary HTML listener also copies trace output into that synch's own log, and it is removed
  ''' in Finally even if the synch throws. Results go to both messengers, and the loop stops early
  ''' once SystemWorking is cleared. The Finally always releases the busy flag and hides the trace
  ''' form.
  ''' </summary>
  Private Sub _SynchronizeSystem()
    Dim TraceListener As SydaRa.IO.Trace.HTMLTraceListener
    FrmPopup.Invoke(ShowTraceFormMarshaller)
    Dim EmailMessenger As New EmailMessenger
    Dim PopupMessenger As New PopupMessenger
    Try
      ' Reset per run, so only errors logged during this run trigger a notification.
      ErrorNotificationRequired = False
      For Each Synch As SynchronizeBase In CurrentSynchs("_synch system start loop")
        If Synch.ForceSynch Then
          Dim TraceListenerAdded As Boolean = False
          Try
            TraceListener = New SydaRa.IO.Trace.HTMLTraceListener(Synch.LogFile, 30000, "")
            Trace.Listeners.Add(TraceListener)
            TraceListenerAdded = True
          Catch ex As Exception
          End Try
          Try
            Trace.WriteLine("")
            Trace.WriteLine("Synchronizing " & Synch.Name & ", " & Date.Now.ToString("d MMM yyyy h:mm:ss tt") & _
                            " (" & Environment.MachineName & "\" & System.Environment.UserName & ")")
            Synch.SynchronizeAndUpdate()
          Finally
            If TraceListenerAdded Then Trace.Listeners.Remove(TraceListener)
            If TraceListener IsNot Nothing Then TraceListener.Dispose()
          End Try
          EmailMessenger.AddSynch(Synch)
          PopupMessenger.AddSynch(Synch)
          Synch.CleanUp()
        End If
        If Not SystemWorking Then Exit For
      Next
      EmailMessenger.Send()
      SendErrorNotifications()
      Dim HTML As String = PopupMessenger.HTML
      ' An empty popup HTML means no popup; the note is traced only when the messenger dropped
      ' results it judged not significant.
      If HTML <> "" Then
        FrmPopup.Invoke(ShowPopupMarshaller, HTML, PopupMessenger.SynchList, PopupMessenger.Width, PopupMessenger.Height)
      ElseIf PopupMessenger.HasIgnoredNonSignificantResults Then
        Trace.WriteLine("The popup notification has been supressed as there are no significant results", "info")
      End If
    Finally
      SystemWorking = False
      FrmPopup.Invoke(HideTraceFormMarshaller)
    End Try
  End Sub

  ''' <summary>
  ''' Same flow as SynchronizeSystem, but it does not check whether any synch is flagged before
  ''' starting the thread; synchs without ForceSynch are skipped inside _Upload.
  ''' </summary>
  Public Sub Upload(ByVal ShowMessage As Boolean)
    If Not AlertSystemWorkingMsg() Then Exit Sub
    Try
      SystemWorking = True
      Dim T As New System.Threading.Thread(AddressOf _Upload)
      T.Name = "Upload thread"
      T.Start()
    Catch ex As Exception
      Trace.WriteLine("The transport may not have started: " & ex.Message, "error")
    End Try
  End Sub

  ''' <summary>
  ''' Mirrors _SynchronizeSystem but calls Transport on each flagged synch instead of
  ''' SynchronizeAndUpdate.
  ''' </summary>
  Private Sub _Upload()
    Dim TraceListener As SydaRa.IO.Trace.HTMLTraceListener
    FrmPopup.Invoke(ShowTraceFormMarshaller)
    Dim EmailMessenger As New EmailMessenger
    Dim PopupMessenger As New PopupMessenger
    Try
      ErrorNotificationRequired = False
      For Each Synch As SynchronizeBase In CurrentSynchs("_upload start loop")
        If Synch.ForceSynch Then
          Dim TraceListenerAdded As Boolean = False
          Try
            TraceListener = New SydaRa.IO.Trace.HTMLTraceListener(Synch.LogFile, 30000, "")
            Trace.Listeners.Add(TraceListener)
            TraceListenerAdded = True
          Catch ex As Exception
          End Try
          Try
            Trace.WriteLine("")
            Trace.WriteLine("Transporting " & Synch.Name)
            Synch.Transport()
          Finally
            If TraceListenerAdded Then Trace.Listeners.Remove(TraceListener)
            If TraceListener IsNot Nothing Then TraceListener.Dispose()
          End Try
          EmailMessenger.AddSynch(Synch)
          PopupMessenger.AddSynch(Synch)
          Synch.CleanUp()
        End If
        If Not SystemWorking Then Exit For
      Next
      EmailMessenger.Send()
      SendErrorNotifications()
      Dim HTML As String = PopupMessenger.HTML
      If HTML <> "" Then
        FrmPopup.Invoke(ShowPopupMarshaller, HTML, PopupMessenger.SynchList, PopupMessenger.Width, PopupMessenger.Height)
      ElseIf PopupMessenger.HasIgnoredNonSignificantResults Then
        Trace.WriteLine("The popup notification has been supressed as there are no significant results", "info")
      End If
    Finally
      SystemWorking = False
      FrmPopup.Invoke(HideTraceFormMarshaller)
    End Try
  End Sub

#End Region

#Region " Timer "

  ''' <summary>
  ''' Once a minute. Skipped entirely while busy, so SynchronizeSystem's busy message box is not
  ''' reached from here. A synch is flagged when it is automatic, due, and under its maximum run
  ''' count. The list is re-sorted by display order before the run starts.
  ''' </summary>
  Private Sub SynchTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles SynchTimer.Elapsed
    If SystemWorking Then Exit Sub
    Try
      For Each Synch As SynchronizeBase In CurrentSynchs("synch timer elapsed")
        If Synch.SynchAutomatically AndAlso Synch.NextSynch <= Date.Now AndAlso Not Synch.HasExceededMaxNumberOfSynchs Then
          Synch.ForceSynch = True
        End If
      Next
      Dim SC As New SynchronizeBase.SynchronizeComparer("")
      SC.SortType = SynchronizeBase.SynchronizeComparer.SortTypes.DisplayOrder
      CurrentSynchs("synch timer elapsed - sort").Sort(SC)
      SynchronizeSystem(False)
    Catch ex As Exception
      Trace.WriteLine("Timer thread failed: " & ex.Message, "error")
    End Try
  End Sub

#End Region

#Region " Synchronization Events "

  ''' <summary>
  ''' Failures are traced under "error", so they reach ErrorTrace and may be mailed. Rescheduling
  ''' here also clears ForceSynch for the completed synch.
  ''' </summary>
  Private Sub Synch_SynchComplete(ByVal Synch As SynchronizeBase, ByVal Success As Boolean, ByVal Msg As String)
    Try
      If Success Then
        Trace.WriteLine(Msg)
      Else
        Trace.WriteLine(Msg, "error")
      End If
      CalculateNextSynch(Synch)
    Catch
    End Try
  End Sub

#End Region

#Region " Access to Forms "

  ''' <summary>
  ''' Guard for every user action that starts work: it shows a message box and returns False while a
  ''' run is active.
  ''' </summary>
  Public Function AlertSystemWorkingMsg() As Boolean
    If SystemWorking Then
      MsgBox("Please stop all activity before proceeding", MsgBoxStyle.OkOnly, ApplicationName)
      Return False
    Else
      Return True
    End If
  End Function

  Public Sub EditGlobalSettings()
    Try
      Dim F As New AppSettingsForm
      AddHandler F.RequestCheckForUpdates, AddressOf OnCheckForUpdates
      F.ShowDialog()
    Catch ex As Exception
      MsgBox("Your settings could not be modified: " & ex.Message, MsgBoxStyle.OkOnly, "Settings")
    End Try
  End Sub

  ''' <summary>
  ''' The form is disposed in Finally even when construction or display fails. A successful check
  ''' records the time through OnUpdatesChecked.
  ''' </summary>
  Public Sub OnCheckForUpdates(ByVal Obj As Object)
    Dim FU As CheckForUpdatesForm
    Try
      FU = New CheckForUpdatesForm("data transport agent", _
                                   Windows.Forms.Application.ProductVersion)
      AddHandler FU.UpdatesChecked, AddressOf OnUpdatesChecked
      FU.ShowDialog()
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Failed to check for updates")
    Finally
      If FU IsNot Nothing Then FU.Dispose()
    End Try
  End Sub

  Private Sub OnUpdatesChecked()
    Settings.SetSetting(LocalSettings.Keys.WhenUpdatesLastChecked, Date.Now.ToString)
  End Sub

#End Region

End Module
