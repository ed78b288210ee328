' Monitors free space on local disks and is compiled only when Target is not "xp_service".
' _Transport reads the disks, by a WMI query for fixed disks or by enumerating logical drives, and
' stores one DiskItem per disk in DiskList; a run within 30 seconds of the last one keeps the old
' list. AreAnyNonCriticalProblemsFound then checks MinSpaceGigabytes and MaxUsedPercent against
' that list, deciding significance and whether the email reports that all is well. FormatList and
' GetCurrentDiskList render the list for the email, popup and trace.
Imports System.Management
Imports System.IO  'required for the "DirectoryInfo" class

#If Target <> "xp_service" Then
Public Class DiskSpace
    Inherits TorteTo.SynchronizeBase

    Public EachDisk As Boolean = False
    ''' <summary>
    ''' -1 means not set; CheckSettings requires both thresholds to be 0 or more, and the threshold
    ''' checks skip any value left at -1.
    ''' </summary>
    Public MinSpaceGigabytes As Integer = -1
    Public MaxUsedPercent As Integer = -1
    ''' <summary>
    ''' Empty means every disk; otherwise a letter such as C, normalised to C: before comparison.
    ''' </summary>
    Public DiskLetter As String = ""
    Public UseWMI As Boolean = True
    ''' <summary>
    ''' Excluded from XML serialisation, so the list is rebuilt by each run rather than saved with
    ''' the settings.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public DiskList As New ArrayList
    ''' <summary>
    ''' Starts at the default Date value, so the first run is never throttled.
    ''' </summary>
    Private _LastTransport As Date

    ''' <summary>
    ''' Appends a colon to a bare letter, so C becomes C: and the stored setting changes; any other
    ''' value whose length is not 2, such as C:\, is rejected.
    ''' </summary>
    Public Overrides Function CheckSettings() As String
        If DiskLetter.Length = 1 Then
            DiskLetter = DiskLetter & ":"
        End If
        If DiskLetter <> "" And DiskLetter.Length <> 2 Then
            Return "An invalid drive letter has been used - it must be specified as a single letter"
        End If
        If MinSpaceGigabytes < 0 And MaxUsedPercent < 0 Then
            Return "No settings were supplied"
        ElseIf MinSpaceGigabytes < 0 Then
            Return "No minimum space (Gigabytes) has been supplied"
        ElseIf MaxUsedPercent < 0 Then
            Return "No maximum disk usage (Percent) has been supplied"
        End If
    End Function

    Public Overrides Function GetSettingsControl() As TorteTo.SettingsControlBase
        Dim tc As New SettingsControl_DiskSpace
        tc.SynchToEdit = Me
        Return tc
    End Function

    Public Overrides Sub Initialize()
    End Sub

    Public Overrides ReadOnly Property SynchDescription() As String
        Get
            Return _
             "Periodically checks whether all fixed disks on this computer are" & vbNewLine & _
             "online and have sufficient free space. You may elect to receive" & vbNewLine & _
             "alerts under two conditions:" & vbNewLine & _
             "1. When a disk's free space has dropped below a figure which" & vbNewLine & _
             "you specify" & vbNewLine & _
             "2. When a disk is using more than a specified percentage of its" & vbNewLine & _
             "maximum available space"
        End Get
    End Property

    Public Overrides ReadOnly Property SynchName() As String
        Get
            Return "Disk Space Monitor"
        End Get
    End Property

    Protected Overrides Sub _ClearCache()

    End Sub

    Protected Overrides Sub _Dispose()

    End Sub

    Protected Overrides Sub _Synchronize()
        'No work to be performed here, because this is performed at the end of _Transport()
    End Sub

    Protected Overrides Sub _Transport()
        ' Runs closer than half a minute apart are skipped; a call 20 seconds after the last gives
        ' 0.33 minutes and leaves DiskList from the earlier run in place.
        If DateTime.Now.Subtract(_LastTransport).TotalMinutes < 0.5 Then
            Trace.WriteLine("Already run recently - waiting", "info")
            Return
        End If
        _LastTransport = DateTime.Now

        If DiskLetter.Length = 1 Then
            Me.DiskLetter = DiskLetter & ":"
        End If

        ' A fresh list each run, so disks from earlier runs never linger.
        DiskList = New ArrayList

        'Code for using WMI
        If Me.UseWMI Then
            ' Only fixed disks (DriveType 3) are asked for, as the description promises.
            Dim qOS As New ObjectQuery("SELECT * FROM Win32_LogicalDisk WHERE DriveType = 3")
            Dim Query As New ManagementObjectSearcher(qOS)
            Dim res As ManagementBaseObject
            For Each res In Query.Get
                ' WMI values pass through strings into Long; a disk with any of these properties
                ' missing is logged as an error and left out.
                Dim Size As String = res("Size")
                Dim FSize As String = res("FreeSpace")
                Dim DriveType As Object = res("DriveType")
                Dim DeviceID As String = res("DeviceID")

                If Not Size Is Nothing AndAlso _
                    Not FSize Is Nothing AndAlso _
                    Not DriveType Is Nothing AndAlso _
                    Not DeviceID Is Nothing Then

                    If Me.DiskLetter = "" Or Me.DiskLetter = DeviceID Then
                        Dim FreeBytes As Long = Convert.ToInt64(FSize)
                        Dim Total As Long = Convert.ToInt64(Size)
                        Dim Percent As Integer = -1
                        If Total > 0 Then
                            ' Used percent is 100 minus the free share, rounded by CInt; 25 GB
                            ' free of 100 GB gives 75. A size of 0 keeps -1, which DiskItem shows
                            ' as ?.
                            Percent = CInt((100 - ((FreeBytes / Total) * 100)))
                        End If
                        AddItemToList(DeviceID, FreeBytes, Total, Percent)
                    Else
                        'No comment here - just ignore the disk
                    End If
                Else
                    Trace.WriteLine("Error reading disk information", "error")
                End If
            Next
        Else
            'Non-WMI technique (obsolete - this shows all drives, including CD drives and floppy drives)
            Dim ADisk As String
            For Each ADisk In System.IO.Directory.GetLogicalDrives

                ' Drive roots look like "C:\", so their first two characters are compared with
                ' the normalised letter.
                ' A drive that is not ready, such as an empty optical drive, is passed over, as
                ' reading its space throws.
                Dim DriveInfo As New System.IO.DriveInfo(ADisk)
                If (Me.DiskLetter = "" Or Me.DiskLetter = Left(ADisk, 2)) AndAlso DriveInfo.IsReady Then
                    Dim FreeBytes As Long = DriveInfo.TotalFreeSpace
                    Dim Total As Long = DriveInfo.TotalSize
                    Dim Percent As Integer = -1
                    If Total > 0 Then
                        Percent = CInt((100 - ((FreeBytes / Total) * 100)))
                    Else
                        Percent = -1
                    End If
                    AddItemToList(ADisk, FreeBytes, Total, Percent)
                End If
            Next
        End If

        'Logic which applies when there is no work to be done
        If DiskList.Count = 0 Then
            ' An empty list ends the run; with WMI this is logged as an error, without it only as
            ' information.
            If Me.UseWMI Then
                If Me.DiskLetter = "" Then
                    Trace.WriteLine("Could not find any disks - WMI failure?", "error")
                Else
                    Trace.WriteLine("No disk found with drive letter " & Me.DiskLetter, "error")
                End If
            Else
                If Me.DiskLetter = "" Then
                    Trace.WriteLine("Could not find any disks", "info")
                Else
                    Trace.WriteLine("No disk found with drive letter " & Me.DiskLetter, "info")
                End If
            End If
            Exit Sub
        End If

        Dim IsCriteriaMet As Boolean = False
        ' Sets IsCriteriaMet when any one disk is below the percent limit or above the free-space
        ' limit; the flag is used only for the trace message below.
        If Me.MaxUsedPercent > -1 Then
            Dim item As DiskItem
            For Each item In DiskList
                If item.UsedPercent < Me.MaxUsedPercent Then
                    IsCriteriaMet = True
                    Exit For
                End If
            Next
        End If
        If Me.MinSpaceGigabytes > -1 Then
            Dim item As DiskItem
            For Each item In DiskList
                ' The 1000L makes the product Long, since 5 GB is 5,000,000,000 bytes, beyond the
                ' Integer range; gigabytes here are powers of 1000.
                If item.FreeSpace > (Me.MinSpaceGigabytes * 1000L * 1000 * 1000) Then
                    IsCriteriaMet = True
                    Exit For
                End If
            Next
        End If

        If IsCriteriaMet Then
            Trace.WriteLine("All disk criteria met", "info")
        End If
    End Sub

    Private Sub AddItemToList(ByVal DriveLetter As String, ByVal FreeBytes As Long, ByVal Total As Long, ByVal Percent As Integer)
        Dim item As New DiskItem
        item.FreeSpace = FreeBytes
        item.UsedPercent = Percent
        item.Name = DriveLetter

        Me.DiskList.Add(item)
    End Sub


    ''' <summary>
    ''' Writes the current list to the trace through FormatList; the returned text is discarded.
    ''' </summary>
    Public Overrides Sub CleanUp()
        FormatList()
    End Sub

    ''' <summary>
    ''' With no threshold breached, "Disk Space is OK" is put before the body; otherwise the disk
    ''' list is appended after two blank lines.
    ''' </summary>
    Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
        'Pop 'Good News' at the top if all conditions pass
        If Not AreAnyNonCriticalProblemsFound() Then
            Msg.Body = "Disk Space is OK" & vbNewLine & vbNewLine & Msg.Body
        Else
            Msg.Body &= vbNewLine & vbNewLine & "Current Disk List:" & GetCurrentDiskList()
        End If
    End Sub

    Public Overrides Function GetHtmlForPopup() As String
        ' FormatList also traces the list each time the popup text is built.
        Return "Current Disk List:<br />" & FormatList().Replace(vbNewLine, "<br />")
    End Function

    Private Function GetCurrentDiskList() As String
        Dim strListItems As New Collections.ArrayList
        Dim item As DiskItem
        For Each item In Me.DiskList
            strListItems.Add(item.ToString)
        Next
        ' Items are joined by new lines, and the header in FormatList and AppendNotification sits
        ' directly before the first item.
        Return String.Join(vbNewLine, DirectCast(strListItems.ToArray(GetType(String)), String()))
    End Function

    Private Function FormatList() As String
        Dim Msg As String = "Current Disk List:" & GetCurrentDiskList
        Trace.WriteLine(Msg, "info")

        Return Msg

    End Function

    ''' <summary>
    ''' True when any disk has reached MaxUsedPercent or has no more free bytes than
    ''' MinSpaceGigabytes allows; with MaxUsedPercent 90, a disk at 92 percent returns True. A disk
    ''' whose percent is -1 never meets the percent test, since the threshold is at least 0 here.
    ''' </summary>
    Private Function AreAnyNonCriticalProblemsFound() As Boolean
        Dim IsCriteriaMet As Boolean = False
        Dim item As DiskItem
        If Me.MaxUsedPercent > -1 Then
            For Each item In DiskList
                If item.UsedPercent >= Me.MaxUsedPercent Then
                    IsCriteriaMet = True
                    Exit For
                End If
            Next
        End If
        If Me.MinSpaceGigabytes > -1 Then
            For Each item In DiskList
                If item.FreeSpace <= (Me.MinSpaceGigabytes * 1000L * 1000 * 1000) Then
                    IsCriteriaMet = True
                    Exit For
                End If
            Next
        End If

        Return IsCriteriaMet
    End Function

    ''' <summary>
    ''' Significance follows directly from a threshold being breached on any disk.
    ''' </summary>
    Public Overrides Function ResultsAreSignificant() As Boolean
        Return Me.AreAnyNonCriticalProblemsFound
    End Function

End Class
''' <summary>
''' One disk's reading; UsedPercent is -1 when the size was zero.
''' </summary>
Class DiskItem
    Public Name As String
    Public UsedPercent As Integer
    Public FreeSpace As Long
    Public Overrides Function ToString() As String
        Dim strPercent As String
        If Me.UsedPercent = -1 Then
            strPercent = "?"
        Else
            strPercent = Me.UsedPercent
        End If
        ' Free space is shown in bytes and in units of 1024 cubed, so 5,000,000,000 bytes appears
        ' as about 4.66 Gb, while the thresholds count gigabytes as 1000 cubed.
        Return Name & ": " & strPercent & "% used - " & Me.FreeSpace & " b (" & (Me.FreeSpace / 1024 / 1024 / 1024) & " Gb)"
    End Function
End Class
#End If
