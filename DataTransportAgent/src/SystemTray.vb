' Runs the application as a notify-area icon with no main window, and turns the icon, its tooltip
' and a context menu into the user's controls for the agent. Main creates the component and wires
' its busy and error handlers into DataTransportAgent.Main. It then runs Initialise, builds the
' tray, and may show a welcome balloon and an update reminder before starting the message loop.
' Menu clicks and balloon clicks are passed on to DataTransportAgent.Main. Disposing the component
' removes the icon and ends the message loop, which is how the Exit item shuts the program down.
Imports System.ComponentModel
Imports SydaRa.Forms
Imports SydaRa.Conversion

Public Class SystemTray
    Inherits System.ComponentModel.Component

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal Container As System.ComponentModel.IContainer)
        Me.New()
        Container.Add(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
            If Not NotifyIcon1 Is Nothing Then
                ' Hiding the icon before disposing it takes it out of the notification area at
                ' once, rather than leaving a dead icon until the mouse passes over it.
                NotifyIcon1.Visible = False
                NotifyIcon1.Dispose()
            End If
            If Not CMSystemTray Is Nothing Then
                CMSystemTray.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
        ' Main starts Application.Run with no form, so this call is what ends that loop and lets
        ' Main return.
        Application.Exit()
    End Sub

    'Required by the Component Designer
    Private components As IContainer

    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents CMSystemTray As System.Windows.Forms.ContextMenu
    Private WithEvents MIExit As System.Windows.Forms.MenuItem
    Private WithEvents MIShowSynchs As System.Windows.Forms.MenuItem
    Private WithEvents MICheckForUpdates As MenuItem
    Private WithEvents MIErrorLog As MenuItem
    Private WithEvents MIConfiguration As MenuItem
    Private WithEvents MIShowLastPopup As MenuItem

    Private WithEvents ErrorBalloon As SystemTrayBalloon

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container()

    End Sub

#End Region

    <STAThread()>
    Public Shared Sub Main()
        Dim NewSystemTray As New SystemTray
        ' Main reports the busy state back to the tray through these delegates, and the error
        ' state once the tray's menu exists (an error traced before it would find no menu).
        DataTransportAgent.Main.SystemTrayWorkingMarshaller = AddressOf NewSystemTray.SystemWorking
        ' When initialisation fails, Main returns before any tray icon exists or the message loop
        ' starts, so the process simply ends.
        If Not DataTransportAgent.Main.Initialise Then Exit Sub

        NewSystemTray.InitialiseSystemTray()
        DataTransportAgent.Main.SystemTrayErrorLoggedMarshaller = AddressOf NewSystemTray.OnErrorLogged
        Try
            NewSystemTray.NotifyIcon1.Text = DataTransportAgent.Main.ApplicationName
        Catch
            NewSystemTray.NotifyIcon1.Text = "Data Transport Agent"
        End Try


        Try
            ' The setting defaults to "True", so the welcome balloon appears until the user clicks
            ' it, which runs OnNeverShowWelcomeMessage and stores "False".
            If ToBoolean(DataTransportAgent.Main.Settings.GetSetting(LocalSettings.Keys.ShowWelcomeForm, "True")) Then
                Dim Msg As String
                Dim Caption As String
                Msg = "The Data Transport Agent is running and may be accessed via the System Tray icon." & vbCrLf & vbCrLf & "[Click this balloon to never show this message again]"
                Caption = "Data Transport Agent"
                ' With a skin whose ShortName is, say, "Acme Sync", the message becomes "Acme Sync
                ' is running and may be accessed..." and the caption becomes "Acme Sync". An empty
                ' or default short name keeps the standard text.
                If Not DataTransportAgent.Main.CurrentSkin Is Nothing AndAlso _
                   DataTransportAgent.Main.CurrentSkin.ShortName <> "" AndAlso _
                   DataTransportAgent.Main.CurrentSkin.ShortName <> "Data Transport Agent" Then
                    Msg = Msg.Replace("The Data Transport Agent", DataTransportAgent.Main.CurrentSkin.ShortName)
                    Caption = DataTransportAgent.Main.CurrentSkin.ShortName
                End If
                Dim NewWelcomeBalloon As New SystemTrayBalloon
                AddHandler NewWelcomeBalloon.BalloonClick, AddressOf OnNeverShowWelcomeMessage
                NewWelcomeBalloon.ShowBalloon(SystemTrayBalloon.EBalloonIcon.Info, Msg, Caption, 15000)
            End If
        Catch
        End Try


        Try
            If ToBoolean(DataTransportAgent.Main.Settings.GetSetting(LocalSettings.Keys.CheckForUpdates, "True")) Then
                Dim StrDate As String
                Dim LastCheck As Date
                StrDate = DataTransportAgent.Main.Settings.GetSetting(LocalSettings.Keys.WhenUpdatesLastChecked, "")
                ' On the first run no check date is stored, so today is saved and treated as the
                ' last check. A new install therefore gets no update reminder until a month has
                ' passed.
                If StrDate = "" Then
                    StrDate = Date.Now.ToString("d MMM yyyy")
                    DataTransportAgent.Main.Settings.SetSetting(LocalSettings.Keys.WhenUpdatesLastChecked, StrDate)
                End If
                LastCheck = ToDate(StrDate)
                Dim Caption As String = "Data Transport Agent"
                If Not DataTransportAgent.Main.CurrentSkin Is Nothing AndAlso _
                   DataTransportAgent.Main.CurrentSkin.ShortName <> "" Then
                    Caption = DataTransportAgent.Main.CurrentSkin.ShortName
                End If
                ' A balloon appears only when the stored date is more than one calendar month ago.
                ' For example, a check recorded 40 days earlier qualifies, and clicking the
                ' balloon runs the same update check as the menu item.
                If LastCheck < Date.Now.AddMonths(-1) Then
                    Dim NewUpdateBalloon As New SystemTrayBalloon
                    AddHandler NewUpdateBalloon.BalloonClick, AddressOf DataTransportAgent.Main.OnCheckForUpdates
                    NewUpdateBalloon.ShowBalloon(SystemTrayBalloon.EBalloonIcon.Info, "Updates may be available...click here", Caption, 15000)
                End If
            End If
        Catch ex As Exception
            ' Any failure while reading or parsing the settings is written to the trace as an
            ' error and does not stop start-up.
            Trace.WriteLine("The application could not check for updates (" & ex.Message & "). Please check manually via the System Tray menu", "error")
        End Try

        ' The loop has no main form and runs until Dispose calls Application.Exit.
        Application.Run()
    End Sub

    Private Shared Sub OnNeverShowWelcomeMessage(ByVal Obj As Object)
        DataTransportAgent.Main.Settings.SetSetting(LocalSettings.Keys.ShowWelcomeForm, "False")
    End Sub

    ''' <summary>
    ''' Must run after Initialise, because the tooltip text and the icon borrowed from a TraceForm
    ''' rely on the application already being set up. OnErrorLogged also depends on the menu items
    ''' built here.
    ''' </summary>
    Private Sub InitialiseSystemTray()
        Me.NotifyIcon1 = New NotifyIcon
        Try
            NotifyIcon1.Text = DataTransportAgent.Main.ApplicationName
        Catch
            NotifyIcon1.Text = "Data Transport Agent"
        End Try
        NotifyIcon1.Visible = True
        ' The tray icon is the icon of a temporary TraceForm. The form is disposed as soon as its
        ' icon has been read.
        Dim AppIcon As New TraceForm
        Me.NotifyIcon1.Icon = AppIcon.Icon
        AppIcon.Dispose()
        Try
            ' If the balloon cannot be created, ErrorBalloon stays Nothing and start-up goes on
            ' without it.
            Me.ErrorBalloon = New SystemTrayBalloon
        Catch ex As Exception

        End Try
        Me.CMSystemTray = New ContextMenu
        Me.MIShowSynchs = New MenuItem("&Manage Synchronizations")
        Me.MIShowSynchs.DefaultItem = True
        Me.CMSystemTray.MenuItems.Add(Me.MIShowSynchs)
        Me.MIConfiguration = New MenuItem("&Configuration")
        Me.CMSystemTray.MenuItems.Add(Me.MIConfiguration)
        Me.MICheckForUpdates = New MenuItem("Check for &Updates")
        Me.CMSystemTray.MenuItems.Add(Me.MICheckForUpdates)
        ' A "-" caption adds a separator line to the menu.
        Me.CMSystemTray.MenuItems.Add("-")
        Me.MIShowLastPopup = New MenuItem("Show last &Popup")
        Me.CMSystemTray.MenuItems.Add(Me.MIShowLastPopup)
        Me.MIErrorLog = New MenuItem("&Error Log")
        Me.CMSystemTray.MenuItems.Add(Me.MIErrorLog)
        ' The Error Log item stays hidden until OnErrorLogged reports an error.
        Me.MIErrorLog.Visible = False
        Me.CMSystemTray.MenuItems.Add("-")
        Me.MIExit = New MenuItem("E&xit")
        Me.CMSystemTray.MenuItems.Add(Me.MIExit)
        Me.NotifyIcon1.ContextMenu = Me.CMSystemTray
    End Sub

    ''' <summary>
    ''' The text is rebuilt from the application name on each call, so repeated busy reports never
    ''' append " (working)" more than once.
    ''' </summary>
    Private Sub SystemWorking(ByVal IsWorking As Boolean)
        Try
            NotifyIcon1.Text = DataTransportAgent.Main.ApplicationName
        Catch
            NotifyIcon1.Text = "Data Transport Agent"
        End Try
        Try
            If IsWorking Then NotifyIcon1.Text &= " (working)"
        Catch ex As Exception

        End Try

    End Sub

    Private Sub OnErrorLogged(ByVal HasError As Boolean)
        ' This is set outside the Try, so the menu item tracks the error state even if swapping
        ' the icon or showing the balloon fails.
        Me.MIErrorLog.Visible = HasError
        Try
            If HasError Then
                ' The icon is swapped to that of an ErrorForm to flag the error. A false report
                ' restores the normal TraceForm icon.
                Dim ErrorIcon1 As New ErrorForm
                Me.NotifyIcon1.Icon = ErrorIcon1.Icon
                ErrorIcon1.Dispose()
                ErrorBalloon.ShowBalloon(SystemTrayBalloon.EBalloonIcon.Error, "The application has encountered an error", DataTransportAgent.Main.ApplicationName, 15000)
            Else
                Dim AppIcon As New TraceForm
                Me.NotifyIcon1.Icon = AppIcon.Icon
                AppIcon.Dispose()
            End If
        Catch
        End Try
    End Sub

    Private Sub MIExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIExit.Click
        Trace.WriteLine("Shutting down...", "info")
        Me.Dispose()
    End Sub

    Private Sub MIErrorLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIErrorLog.Click
        DataTransportAgent.Main.ShowErrorLog()
    End Sub

    ''' <summary>
    ''' Clicking the error balloon opens the error log, just as the menu item does.
    ''' </summary>
    Private Sub OnErrorBalloonClick(ByVal Obj As Object) Handles ErrorBalloon.BalloonClick
        MIErrorLog_Click(Nothing, Nothing)
    End Sub

    Private Sub MIConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIConfiguration.Click
        DataTransportAgent.Main.EditGlobalSettings()
    End Sub

    ''' <summary>
    ''' Double-clicking the tray icon performs the same action as this menu item.
    ''' </summary>
    Private Sub MIShowSynchs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIShowSynchs.Click, NotifyIcon1.DoubleClick
        DataTransportAgent.Main.ShowSynchs()
    End Sub

    ''' <summary>
    ''' The Popup event fires before the menu is drawn, so the item always shows "Hide Console" or
    ''' "Open Console" to match the console's current state.
    ''' </summary>
    Private Sub CMSystemTray_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMSystemTray.Popup
        If DataTransportAgent.Main.ConsoleIsOpen Then
            Me.MIShowSynchs.Text = "Hide Console"
        Else
            Me.MIShowSynchs.Text = "Open Console"
        End If
    End Sub

    Private Sub MICheckForUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MICheckForUpdates.Click
        DataTransportAgent.Main.OnCheckForUpdates(Nothing)
    End Sub

    Private Sub MIShowLastPopup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIShowLastPopup.Click
        Try
            DataTransportAgent.Main.ReshowPopup()
        Catch ex As Exception
            ' A failure to reshow the popup is reported to the user in a message box instead of
            ' being thrown.
            MsgBox("The last popup notification could not be shown: " & ex.Message, MsgBoxStyle.OkOnly, DataTransportAgent.Main.ApplicationName)
        End Try
    End Sub
End Class
