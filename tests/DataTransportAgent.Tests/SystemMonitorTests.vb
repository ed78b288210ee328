Imports Xunit
Imports SystemMonitorSynchLibrary

''' <summary>
''' Part 010: the command line, disk space and disk space monitor jobs, run from settings saved by
''' their own settings controls where the controls carry the setting.
''' </summary>
Public Class SystemMonitorTests

    ''' <summary>A temp X/Synchs/&lt;id&gt; folder for the job's lock file.</summary>
    Private Shared Function NewJob(Of T As {TorteTo.SynchronizeBase, New})() As T
        ' Each call makes a new GUID-named temp root, so jobs from different tests or repeated
        ' runs do not share a storage folder or lock file. The trailing Synchs\1 copies the
        ' program's folder layout.
        Dim Job As New T
        Job.StorageFolderOnDiskOverride = IO.Path.Combine(IO.Path.GetTempPath, "sysmon" & Guid.NewGuid.ToString("N"), "Synchs", "1")
        IO.Directory.CreateDirectory(Job.StorageFolderOnDiskOverride)
        Return Job
    End Function

    ''' <summary>
    ''' Shows the job's settings control on a form (Load fills it), sets the named controls
    ''' (Boolean: Checked, Integer: SelectedIndex, String: Text) and saves.
    ''' </summary>
    Private Shared Sub SaveSettings(ByVal Job As TorteTo.SynchronizeBase, ByVal ParamArray Values() As Object)
        Using F As New Form
            Dim Ctl As TorteTo.SettingsControlBase = Job.GetSettingsControl
            F.Controls.Add(Ctl)
            F.Show()
            ' Values are name/value pairs, so the loop steps by two: Values(i) is a control name
            ' and Values(i + 1) is the value for it. An odd count throws when Values(i + 1) runs
            ' past the end.
            For i As Integer = 0 To Values.Length - 1 Step 2
                ' Find searches nested children (True) and takes the first match, throwing if
                ' nothing matches. Holding the result as Object lets late binding set Checked,
                ' SelectedIndex or Text on whatever control type it turns out to be.
                Dim C As Object = Ctl.Controls.Find(Values(i), True)(0)
                ' The value's runtime type picks the property: Boolean sets Checked, Integer sets
                ' SelectedIndex, and anything else sets Text. Numbers meant for text boxes must
                ' therefore be passed as strings, as the DiskSpace tests do with CStr.
                If TypeOf Values(i + 1) Is Boolean Then
                    C.Checked = Values(i + 1)
                ElseIf TypeOf Values(i + 1) Is Integer Then
                    C.SelectedIndex = Values(i + 1)
                Else
                    C.Text = Values(i + 1)
                End If
            Next
            ' Save copies the control values back onto the job. It runs inside the Using, while
            ' the form and control still exist.
            Ctl.Save()
        End Using
    End Sub

    Private Shared Function Run(ByVal Job As TorteTo.SynchronizeBase) As Boolean
        Dim Failure As String = Nothing
        ' Failure is set only by an unsuccessful SynchComplete, so the Null assertion below fails
        ' the test on any reported failure and shows its message.
        AddHandler Job.SynchComplete, Sub(S, Success, Msg) If Not Success Then Failure = Msg
        Job.SynchronizeAndUpdate()
        Assert.Null(Failure)
        ' Unlike the web tests' Run, this does not call CleanUp; callers that run a job twice call
        ' CleanUp themselves between runs.
        Return Job.ResultsAreSignificant
    End Function

    <Fact>
    Public Sub CommandOutputIsCapturedAndSignificantOnlyOnChange()
        Dim Job As CommandLine.CommandLineSynch = NewJob(Of CommandLine.CommandLineSynch)()
        Dim Data As String = IO.Path.Combine(Job.StorageFolderOnDiskOverride, "data.txt")
        Dim Output As String = IO.Path.Combine(Job.StorageFolderOnDiskOverride, "output.txt")
        ' The saved command runs /bin/sh -c "cat '<data.txt>'", so the job's output is whatever
        ' the data file holds. The path is single-quoted inside the double-quoted -c argument.
        SaveSettings(Job, "TxtPathToFile", "/bin/sh", "TxtArguments", "-c ""cat '" & Data & "'""",
                     "ChkWaitForExit", True, "TxtProcessTimeout", "20", "ChkOverwriteOutput", True,
                     "ChkSaveOutputToDisk", True, "TxtSaveOutputFile", Output, "ChkEmailOutput", True, "ChkWaitBeforeSendingText", False)
        IO.File.WriteAllText(Data, "one")

        ' First run: with no earlier output, "one" is significant, and it appears in the popup, in
        ' output.txt and as the mail body.
        Assert.True(Run(Job))
        Assert.Equal("one", Job.GetHtmlForPopup)
        Assert.Equal("one", IO.File.ReadAllText(Output))
        Dim Mail As New Net.Mail.MailMessage
        Job.AppendNotification(Mail)
        Assert.Equal("one", Mail.Body)
        Job.CleanUp()
        ' After CleanUp, a rerun over unchanged data ("one" again) is not significant. Writing
        ' "two" below makes the next run significant, so significance follows a change from the
        ' previous output.
        Assert.False(Run(Job))
        Job.CleanUp()
        IO.File.WriteAllText(Data, "two")
        Assert.True(Run(Job))
        Assert.Equal("two", Job.GetHtmlForPopup)
    End Sub

    <Fact>
    Public Sub TextIsSentToTheProcessInput()
        Dim Job As CommandLine.CommandLineSynch = NewJob(Of CommandLine.CommandLineSynch)()
        Job.PathToFile = "/bin/cat"
        Job.OverwriteStandardInput = True
        Job.OverwriteStandardOutput = True
        Job.WaitBeforeSendingText = False
        ' The input has leading and trailing spaces and an empty middle line. The expected "alpha"
        ' LF "beta" LF shows that each line is trimmed, empty lines are dropped, and each line
        ' reaches cat with an LF ending.
        Job.SendTextToProcess = " alpha" & vbCrLf & vbCrLf & "beta "

        Assert.True(Run(Job))
        Assert.Equal("alpha" & vbLf & "beta" & vbLf, Job.GetHtmlForPopup)
    End Sub

    <Fact>
    Public Sub TimeoutEndsALongCommand()
        Dim Job As CommandLine.CommandLineSynch = NewJob(Of CommandLine.CommandLineSynch)()
        Dim PidFile As String = IO.Path.Combine(Job.StorageFolderOnDiskOverride, "pid")
        Job.PathToFile = "/bin/sh"
        ' The shell writes its own PID ($$) to a file and then execs sleep, which keeps that PID.
        ' This lets the test check afterwards that this very process was ended.
        Job.Argument = "-c ""echo $$ > '" & PidFile & "'; exec sleep 60"""
        Job.WaitForExit = True
        Job.ProcessTimeoutSeconds = 1

        ' The same one-second timeout is checked with output capture off and then on.
        For Each CaptureOutput As Boolean In {False, True}
            Job.OverwriteStandardOutput = CaptureOutput
            Dim Watch As Stopwatch = Stopwatch.StartNew
            Run(Job)
            ' With a 1 s timeout, the run must not end before about 0.9 s and must end far short
            ' of the 60 s sleep; 20 s allows for a slow host.
            Assert.InRange(Watch.Elapsed.TotalSeconds, 0.9, 20)
            Dim Pid As Integer = CInt(IO.File.ReadAllText(PidFile).Trim)
            ' The pause gives the system time to remove the ended process's /proc entry before the
            ' check.
            Threading.Thread.Sleep(500)
            Assert.False(IO.Directory.Exists("/proc/" & Pid), "the command is still running")
        Next
    End Sub

    <Fact>
    Public Sub DBInspectorWizardBuildsTheCommandLine()
        ' Fills the wizard's form once its dialog is open, and saves it.
        Dim Tmr As New Timer With {.Interval = 100}
        ' This is a WinForms timer, so Tick runs on the UI thread while PromptUser's modal dialog
        ' pumps messages. It polls every 100 ms until the wizard form is open.
        AddHandler Tmr.Tick, Sub()
                                 Dim Wizard As Form = Application.OpenForms.OfType(Of DBInspectorSettings).FirstOrDefault
                                 If Wizard Is Nothing Then Return
                                 ' Stopping first means the form is filled and saved only once.
                                 Tmr.Stop()
                                 Wizard.Controls.Find("TxtAccess", True)(0).Text = "/data/orders.mdb"
                                 Wizard.Controls.Find("TxtUsername", True)(0).Text = "admin"
                                 Wizard.Controls.Find("TxtPassword", True)(0).Text = "secret"
                                 CType(Wizard.Controls.Find("BtnSave", True)(0), Button).PerformClick()
                             End Sub
        Tmr.Start()
        Dim Arg As New CommandLine.DBInspector
        ' PromptUser blocks while the wizard is shown and returns True after BtnSave is clicked.
        Assert.True(Arg.PromptUser("/opt/dbinspector"))
        Tmr.Dispose()
        ' Each field is quoted and placed after its own switch, in the order file, username,
        ' password.
        Assert.Equal("-sourcefile ""/data/orders.mdb"" -sourceusername ""admin"" -sourcepassword ""secret""", Arg.Value)
    End Sub

    <Fact>
    Public Sub DiskSpaceReportsDisksUnderItsMinimum()
        ' Most free space in bytes becomes whole gigabytes by integer division by 10^9, plus one.
        ' For example, 250,300,000,000 bytes gives 250 + 1 = 251, a minimum above every drive's
        ' free space, so every drive is reported.
        Dim MostFree As Long = IO.Directory.GetLogicalDrives.Max(Function(D) New IO.DriveInfo(D).TotalFreeSpace)
        Dim Above As DiskSpace = NewJob(Of DiskSpace)()
        SaveSettings(Above, "TxtMinSpaceGigabytes", CStr(MostFree \ 1000000000 + 1), "TxtMaxUsedPercent", "100", "ChkUseWMI", False)
        ' Appending "" turns Nothing into "", so both empty results pass.
        Assert.Equal("", Above.CheckSettings & "")
        Assert.True(Run(Above))
        Above.SaveToDisk()
        ' Every logical drive must appear in the popup, followed by ": ".
        For Each D As String In IO.Directory.GetLogicalDrives
            Assert.Contains(D & ": ", Above.GetHtmlForPopup)
        Next

        Dim Below As DiskSpace = NewJob(Of DiskSpace)()
        ' A 0 GB minimum and 100% usage limit cannot be crossed, so the run is not significant.
        SaveSettings(Below, "TxtMinSpaceGigabytes", "0", "TxtMaxUsedPercent", "100", "ChkUseWMI", False)
        Assert.False(Run(Below))
    End Sub

    <Fact>
    Public Sub DiskSpaceMaxUsedPercentCountsTheLimitItself()
        ' This finds the highest used percentage among drives with a nonzero size; the filter
        ' avoids dividing by zero. For example, 40 GB free of 100 GB gives 100 − 40 = 60; CInt
        ' rounds to the nearest integer, with halves going to the even one.
        Dim MostUsed As Integer = IO.Directory.GetLogicalDrives.Select(Function(D) New IO.DriveInfo(D)).Where(Function(D) D.TotalSize > 0).Max(Function(D) CInt(100 - D.TotalFreeSpace / D.TotalSize * 100))
        ' A limit equal to the highest usage must trigger, so usage at the limit counts as over
        ' it. A limit one higher must not trigger.
        For Each Limit As Integer In {MostUsed, MostUsed + 1}
            Dim Job As DiskSpace = NewJob(Of DiskSpace)()
            Job.UseWMI = False
            Job.MaxUsedPercent = Limit
            Assert.Equal(Limit = MostUsed, Run(Job))
        Next
    End Sub

    <Fact>
    Public Sub DiskSpaceCheckSettingsMessages()
        Dim Job As New DiskSpace With {.DiskLetter = "C:\"}
        ' "C:\" is rejected; only a single letter is accepted.
        Assert.Equal("An invalid drive letter has been used - it must be specified as a single letter", Job.CheckSettings)
        Job.DiskLetter = "C"
        ' With a valid letter, the next check is that some limit is given. The letter reads back
        ' with a colon added.
        Assert.Equal("No settings were supplied", Job.CheckSettings)
        Assert.Equal("C:", Job.DiskLetter)
        Job.MinSpaceGigabytes = 3
        ' A minimum space alone is not enough; a maximum usage percent is also required.
        Assert.Equal("No maximum disk usage (Percent) has been supplied", Job.CheckSettings)
        Job.MaxUsedPercent = 90
        Assert.Equal("", Job.CheckSettings & "")
    End Sub

    <Fact>
    Public Sub DiskSpaceMonitorAlertsThroughItsDrive()
        Dim Low As DiskSpaceMonitor.DiskSpaceMonitor = NewJob(Of DiskSpaceMonitor.DiskSpaceMonitor)()
        ' Index 0 picks the first drive in the list. An alert size of 1,000,000,000 MB exceeds any
        ' real drive, so the alert must fire.
        SaveSettings(Low, "DrpDrives", 0, "ChkSendAlert", True, "RadAlertSize", True, "TxtRemainingMB", "1000000000")
        Assert.Equal("", Low.CheckSettings)
        Assert.True(Run(Low))
        Assert.Contains("remaining on drive " & Low.DriveName, Low.GetHtmlForPopup)
        ' Only ChkSendAlert is changed; the other settings come back from the job when the control
        ' loads. With the alert off, the run is not significant even though space is short.
        SaveSettings(Low, "ChkSendAlert", False)
        Assert.False(Run(Low))

        Dim Plenty As DiskSpaceMonitor.DiskSpaceMonitor = NewJob(Of DiskSpaceMonitor.DiskSpaceMonitor)()
        ' The alert fires only when a drive's free share drops under 0.001 percent, so this run is
        ' expected to stay quiet.
        SaveSettings(Plenty, "DrpDrives", 0, "ChkSendAlert", True, "RadAlertPercentage", True, "TxtRemainingPercentage", "0.001")
        Assert.False(Run(Plenty))
    End Sub

    <Fact>
    Public Sub DiskSpaceMonitorCheckSettingsMessages()
        ' Asking for a size alert with no level and no drive yields both messages, joined by CrLf,
        ' with the level message first.
        Dim Job As New DiskSpaceMonitor.DiskSpaceMonitor With {.SendAlertOnSize = True}
        Assert.Equal("Please specify an alert level for the space-shortage alert" & vbCrLf &
                     "Please specify the drive which you would like to monitor", Job.CheckSettings)
    End Sub

End Class
