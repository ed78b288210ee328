' Measures the free space on one drive through the Scripting FileSystemObject, writes it to the
' trace and decides whether it has fallen below a configured threshold. _Transport resets the two
' cached measurements to -1 and then fills them from the drive whose letter matches DriveName.
' ResultsAreSignificant, AlertMessage, AppendNotification and GetHtmlForPopup all read those
' cached values, so they reflect the latest _Transport call. CheckSettings validates the public
' settings, and GetSettingsControl returns an editor bound to this instance.
Imports TorteTo

Namespace DiskSpaceMonitor

    Public Class DiskSpaceMonitor
        Inherits TorteTo.SynchronizeBase

        REM Settings
        Protected Overloads Overrides Sub _ClearCache()
        End Sub

        Protected Overloads Overrides Sub _Dispose()

        End Sub

        Protected Overloads Overrides Sub _Synchronize()

            Trace.WriteLine("Preparing disk space monitor for drive " & DriveName)

        End Sub

        ''' <summary>
        ''' -1 means no successful measurement since the last _Transport; ResultsAreSignificant
        ''' excludes it, since -1 would otherwise sit below any positive threshold.
        ''' </summary>
        Private MBRemaining As Double = -1
        Private PercentageRemaining As Double = -1

        ''' <summary>
        ''' DriveName is compared with Drive.DriveLetter, so it holds the bare letter such as "C",
        ''' with no colon.
        ''' </summary>
        Public AlertWhenUnderMB As Double = 0, AlertWhenUnderPercentage As Double = 0, DriveName As String = ""
        Public SendAlertOnPercentage As Boolean = False, SendAlertOnSize As Boolean = False
        ''' <summary>
        ''' Derived from the two flags, so it is kept out of XML serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property SendDiskSpaceShortageAlert() As Boolean
            REM You should send a warning if either alert mechanism is engaged
            Get
                Return SendAlertOnPercentage Or SendAlertOnSize
            End Get
        End Property

        Private ReadOnly Property AlertMessage() As String
            Get
                ' For example, 1536.5 MB free shows as "1,536.50MB"; before any successful
                ' measurement it shows -1.00MB (-1.00%).
                Return "You have " & MBRemaining.ToString("#,##0.00") & "MB (" & PercentageRemaining.ToString("0.00") & "%) remaining on drive " & DriveName
            End Get
        End Property

        Protected Overloads Overrides Sub _Transport()
            REM Checks the space remaining, and reports on this space if the limit has been used

            MBRemaining = -1
            PercentageRemaining = -1
            ' Leaving early keeps both values at -1, so ResultsAreSignificant returns False.
            If DriveName = "" Then
                Trace.WriteLine("No drive name has been specified - please adjust your settings", "error")
                Exit Sub
            End If


            Dim fsoFileSystem As New Scripting.FileSystemObject, Found As Boolean = False

            REM Find the drive specified by the user
            For Each driveThis As Scripting.Drive In fsoFileSystem.Drives
                ' The first drive whose letter matches wins; the loop stops there.
                If driveThis.DriveLetter = DriveName Then
                    REM We had it
                    MBRemaining = (driveThis.FreeSpace / 1024) / 1024
                    ' For example, 50 GB free of 200 GB total gives 25.
                    PercentageRemaining = (driveThis.FreeSpace / driveThis.TotalSize) * 100
                    Found = True
                    Exit For
                End If
            Next
            If Not Found Then
                ' Reached when no drive letter matched; both values stay at -1.
                Trace.WriteLine("Drive '" & DriveName & "' could not be uniquely identified", "error")
                Exit Sub
            End If

            REM Determine the alert message
            If MBRemaining > AlertWhenUnderMB Then
                REM There was no shortage
                Trace.WriteLine(AlertMessage)
            Else
                ' The "info" category is chosen by the MB threshold alone, whichever alert flags
                ' are set.
                Trace.WriteLine(AlertMessage, "info")
            End If

        End Sub


        Public Overloads Overrides Function CheckSettings() As String
            ' Each failed check appends one message, so nothing is appended when every check
            ' passes.
            Dim strErrors As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)

            ' A threshold of zero or less is rejected only when its alert flag is on.
            If SendAlertOnSize AndAlso AlertWhenUnderMB <= 0 Then
                strErrors.Append("Please specify an alert level for the space-shortage alert")
            End If
            If SendAlertOnPercentage AndAlso AlertWhenUnderPercentage <= 0 Then
                strErrors.Append("Please specify a percentage level for the space-shortage alert")
            End If
            If DriveName = "" Then
                strErrors.Append("Please specify the drive which you would like to monitor")
            End If
            Return strErrors.ToString
        End Function

        Public Overloads Overrides Function GetSettingsControl() As TorteTo.SettingsControlBase
            Dim ctlSettings As New SettingsControl
            ' The control reads and writes this instance through SynchToEdit when it loads and
            ' saves.
            ctlSettings.SynchToEdit = Me
            Return ctlSettings
        End Function

        Public Overloads Overrides Sub Initialize()
            REM We have nothing to do - just a reminder for the developer
        End Sub

        Public ReadOnly Overloads Overrides Property SynchDescription() As String
            Get
                Return "Checks the space remaining on a particular hard drive"
            End Get
        End Property

        Public ReadOnly Overloads Overrides Property SynchName() As String
            Get
                Return "Disk Space Monitor"
            End Get
        End Property

        Public Overloads Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
            REM We have a space shortage
            If SendDiskSpaceShortageAlert Then
                ' The message is appended to the existing body with no separator.
                Msg.Body &= AlertMessage
            End If
        End Sub

        Public Overrides Function GetHtmlForPopup() As String
            Return AlertMessage
        End Function

        ''' <summary>
        ''' Either condition is enough. Size uses &lt;= but percentage uses &lt;: with a 500 MB
        ''' threshold, exactly 500 MB counts, but 10% against a 10% threshold does not.
        ''' </summary>
        Public Overloads Overrides Function ResultsAreSignificant() As Boolean
            REM Return true if the alert causes a space-shortage alert
            Return _
                (SendAlertOnSize AndAlso MBRemaining <> -1 AndAlso MBRemaining <= AlertWhenUnderMB) Or _
                (SendAlertOnPercentage AndAlso PercentageRemaining <> -1 AndAlso PercentageRemaining < AlertWhenUnderPercentage)
        End Function
    End Class

End Namespace
