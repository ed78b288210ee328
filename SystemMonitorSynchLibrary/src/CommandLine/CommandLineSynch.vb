' Runs an external program as a scheduled synchronization task, optionally feeding it text through
' standard input, waiting for it with a timeout and capturing its standard output. _Transport does
' all the work: it resets ProcessOutput, starts the process and writes its input. It then waits
' while a one-second timer updates Status and honours abort requests, kills the process on
' timeout, and reads and optionally saves the output. ProcessOutput then feeds the email, the
' popup and the significance test, and CleanUp copies it into LastProcessOutput so the next run is
' compared with this one. The Argument classes build an argument string by prompting the user,
' either as free text or through a settings dialog.
Namespace CommandLine
    ''' <summary>
    ''' Value holds the complete argument text including its switch, and the overridable members let
    ''' subclasses supply their own label and way of prompting.
    ''' </summary>
    Public Class Argument
        Public Value As String = ""
        Public Overridable ReadOnly Property Description() As String
            Get
                Return "Custom Argument"
            End Get
        End Property
        ''' <summary>
        ''' Returns True and stores the text only when the user enters something; InputBox yields an
        ''' empty string on Cancel, so Cancel and an empty entry both return False and leave Value
        ''' unchanged. PathToFile is not used here.
        ''' </summary>
        Public Overridable Function PromptUser(ByVal PathToFile As String) As Boolean
            Dim strT As String = InputBox("Please enter the full argument, including the switch/key and value (if any)", "Enter Custom Argument")
            If strT = "" Then
                Return False
            Else
                Me.Value = strT
                Return True
            End If
        End Function
    End Class

    ''' <summary>
    ''' Argument built from the settings of a database inspector dialog rather than typed by hand.
    ''' </summary>
    Public Class DBInspector
        Inherits Argument

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Database Inspector"
            End Get
        End Property
        ''' <summary>
        ''' Shows the dialog modally for the given program path; Value is replaced only when the
        ''' dialog was saved and produced a non-empty command line, otherwise False is returned and
        ''' Value keeps its old text.
        ''' </summary>
        Public Overrides Function PromptUser(ByVal PathToFile As String) As Boolean
            Dim tDB As New DBInspectorSettings(PathToFile)
            tDB.ShowDialog()
            If Not tDB.IsSaved Then
                Return False
            End If
            Dim strCL As String = tDB.CreateCommandLine
            If strCL = "" Then
                Return False
            Else
                Me.Value = strCL
                Return True
            End If
        End Function
    End Class

    Public Class CommandLineSynch
        Inherits TorteTo.SynchronizeBase

        ''' <summary>
        ''' Recreated on every _Transport run and disposed in its Finally block, so it refers to a
        ''' live process only while a run is in progress.
        ''' </summary>
        Private WithEvents WorkerProcess As Process
        ''' <summary>
        ''' Counted down once a second by OnWaitForExitProgress; _Transport resets it to
        ''' ProcessTimeoutSeconds at the start of each run.
        ''' </summary>
        Protected ProcessTimeoutSecondsRemaining As Integer = 0
        Public PathToFile As String = ""
        Public Argument As String = ""
        Public ProcessTimeoutSeconds As Integer = 120
        Public WaitForExit As Boolean = False
        Public OverwriteStandardInput As Boolean = False
        Public OverwriteStandardOutput As Boolean = False
        Public IncludeOutputInEmail As Boolean = False
        Public SaveOutputToDisk As Boolean = False
        Public SaveOutputToFileName As String = ""
        Public SendTextToProcess As String = ""
        ''' <summary>
        ''' Passed to WaitForInputIdle in milliseconds, so the default of 5 waits up to 5000 ms for
        ''' the program to become idle before input is written.
        ''' </summary>
        Public ProcessWaitBeforeSendingTextSeconds As Integer = 5
        Public WaitBeforeSendingText As Boolean = True
        Protected ProcessOutput As String = ""
        Public LastProcessOutput As String = "" 'New addition. We need to record the output of the last successful execution, for comparison by CleanUp

        Protected Overrides Sub _ClearCache()

        End Sub

        Protected Overrides Sub _Dispose()

        End Sub

        ''' <summary>
        ''' Only traces when a path is set; the process itself is started in _Transport.
        ''' </summary>
        Protected Overrides Sub _Synchronize()
            'No work required
            If Me.PathToFile = "" Then
                Return
            End If
            Trace.WriteLine("Preparing command line")
        End Sub

        Protected Overrides Sub _Transport()
            Me.ProcessOutput = ""   'Reset fally to ensure a fresh start
            ' The countdown starts from the full timeout, e.g. 120, so the status shows 119s
            ' remaining after the first timer tick.
            Me.ProcessTimeoutSecondsRemaining = Me.ProcessTimeoutSeconds
            ' Each settings check below ends the run before anything starts; because ProcessOutput
            ' was already cleared, such a run yields empty output, which ResultsAreSignificant
            ' treats as not significant and which leaves the email and popup text empty.
            If Me.WaitForExit AndAlso Me.ProcessTimeoutSeconds <= 0 Then
                Trace.WriteLine("The system cannot wait for your command line to exit until you have specified a process time out which is greater than zero", "error")
                Exit Sub
            End If
            If Me.WaitBeforeSendingText AndAlso Me.ProcessWaitBeforeSendingTextSeconds <= 0 Then
                Trace.WriteLine("The system cannot pause before sending text to the command line, until you have specified the number of seconds to pause for", "error")
                Exit Sub
            End If

            If Me.PathToFile = "" Then
                Trace.WriteLine("No path has been specified")
                Exit Sub
            End If

            Try

                Trace.WriteLine("Executing " & Me.PathToFile & " " & Me.Argument)

                Me.WorkerProcess = New Process
                Me.WorkerProcess.EnableRaisingEvents = True


                If Me.OverwriteStandardInput Then
                    Me.WorkerProcess.StartInfo.RedirectStandardInput = True
                End If
                ' Redirecting either stream requires UseShellExecute to be False, so the shell is
                ' used only when neither stream is redirected.
                Me.WorkerProcess.StartInfo.UseShellExecute = Not Me.OverwriteStandardOutput And Not Me.OverwriteStandardInput
                Me.WorkerProcess.StartInfo.RedirectStandardOutput = Me.OverwriteStandardOutput
                Me.WorkerProcess.StartInfo.RedirectStandardInput = Me.OverwriteStandardInput
                Me.WorkerProcess.StartInfo.FileName = Me.PathToFile
                Me.WorkerProcess.StartInfo.Arguments = Me.Argument
                If Not Me.WorkerProcess.Start Then
                    Trace.WriteLine("The process could not be started (unknown exception)", "error")
                    Exit Sub
                End If
                ' Text is written only when input is redirected; SendTextToProcess is ignored
                ' otherwise.
                If Me.OverwriteStandardInput Then
                    Try
                        If Me.WaitBeforeSendingText Then
                            ' WaitForInputIdle throws for programs without a graphical interface;
                            ' the handler below matches the framework message text and rethrows
                            ' with advice, and that exception leaves _Transport after the Finally
                            ' disposes the process.
                            Me.WorkerProcess.WaitForInputIdle(Me.ProcessWaitBeforeSendingTextSeconds * 1000)
                        End If
                    Catch ex As Exception
                        Dim strMsg As String = ex.Message
                        If strMsg.IndexOf("does not have a graphical interface") <> -1 Then
                            Throw New Exception("The system cannot wait before sending text. This may be because the application your command line called does not have a graphical user interface. Please adjust your settings by removing the requirement to wait before sending input")
                        Else
                            Throw New Exception(ex.Message)
                        End If
                    End Try

                    Dim swStandardInput As IO.StreamWriter
                    Try
                        swStandardInput = Me.WorkerProcess.StandardInput
                        Dim strLine As String
                        ' Input is split on line feeds and each piece trimmed, which also removes
                        ' a trailing carriage return; blank pieces are skipped, so the text dir, a
                        ' blank line and exit sends only the two lines dir and exit.
                        For Each strLine In Me.SendTextToProcess.Split(New Char() {ControlChars.Lf})
                            strLine = strLine.Trim
                            If strLine <> "" Then
                                Trace.WriteLine(">> " & strLine, "info")
                                swStandardInput.WriteLine(strLine)
                            End If
                        Next
                    Catch ex As Exception
                        Trace.WriteLine("Your text could not be sent to the process: " & ex.Message, "error")
                    Finally
                        ' Closing standard input signals end of input to the process, which many
                        ' console programs need before they finish.
                        If swStandardInput IsNot Nothing Then
                            swStandardInput.Close()
                        End If
                    End Try
                End If

                ' The timer fires immediately and then every second on a thread-pool thread while
                ' this thread blocks in WaitForExit; it is disposed as soon as the wait ends,
                ' whether by exit or by timeout.
                If Me.WaitForExit Then
                    'Create a timer which sets the status when a time-out is about to take place
                    Dim tmr As New Threading.Timer(AddressOf OnWaitForExitProgress, Nothing, 0, 1000)
                    Me.WorkerProcess.WaitForExit(Me.ProcessTimeoutSeconds * 1000)
                    tmr.Dispose()
                End If

                ' Runs before the output is read, so reading cannot block on a process that
                ' outlived the timeout. Output it already wrote is still read below.
                If Me.WaitForExit AndAlso Not Me.WorkerProcess.HasExited Then
                    Trace.WriteLine("The process has been running for " & Me.ProcessTimeoutSeconds & " seconds, and will be terminated. To change this behaviour, please modify your settings", "info")

                    Try
                        Me.Status = "Timeout reached - killing process"
                        Me.WorkerProcess.Kill()
                        ' Process terminated. 
                    Catch ex As Exception
                        ' process could not be terminated - probably already quit
                        Trace.WriteLine("The process could not be killed: " & ex.Message, "info")
                    End Try
                End If

                ' After an abort the output is neither read nor saved; ProcessOutput stays empty
                ' and the Finally still disposes the process.
                If Me.AbortRequested Then
                    Exit Sub
                End If

                If Me.OverwriteStandardOutput Then
                    ' ReadToEnd returns only when the process closes its output, so without
                    ' WaitForExit this call waits for the program to finish writing.
                    Me.ProcessOutput = Me.WorkerProcess.StandardOutput.ReadToEnd
                    If Me.ProcessOutput <> "" Then
                        Trace.WriteLine(Me.ProcessOutput)
                        ' Saving needs both the flag and a file name; the file is overwritten, and
                        ' a failure to write is only traced, so the output is still used for the
                        ' email and popup.
                        If Me.SaveOutputToDisk AndAlso _
                            Me.SaveOutputToFileName <> "" Then
                            Trace.WriteLine("Saving output to '" & Me.SaveOutputToFileName & "'")
                            Dim sw As IO.StreamWriter
                            Try
                                sw = New IO.StreamWriter(Me.SaveOutputToFileName)
                                sw.Write(Me.ProcessOutput)
                            Catch ex As Exception
                                Trace.WriteLine("The output could not be saved to file '" & Me.SaveOutputToFileName & "': " & ex.Message, "error")
                            Finally
                                If sw IsNot Nothing Then
                                    sw.Close()
                                End If
                            End Try
                        End If
                    Else
                        Trace.WriteLine("No output was received from the command line process")
                    End If
                End If


            Finally
                ' Disposing releases the process handle but does not stop a process still running
                ' when WaitForExit is off.
                If Me.WorkerProcess IsNot Nothing Then
                    Me.WorkerProcess.Dispose()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Timer callback, run once a second during WaitForExit. An abort request kills the
        ''' process, which ends the wait in _Transport early. The status stops changing once the
        ''' remaining count reaches zero; with a 3 second timeout the ticks show 2s and 1s, and the
        ''' third tick leaves the last message in place.
        ''' </summary>
        Private Sub OnWaitForExitProgress(ByVal state As Object)
            If Me.AbortRequested Then
                Trace.WriteLine("Aborting process at user request", "info")
                Me.WorkerProcess.Kill()
            End If
            Me.ProcessTimeoutSecondsRemaining -= 1
            If Me.ProcessTimeoutSecondsRemaining > 0 Then
                Me.Status = "Waiting for process to exit (" & Me.ProcessTimeoutSecondsRemaining & "s remaining)"
            End If
        End Sub

        ''' <summary>
        ''' Only an empty path is reported as a problem.
        ''' </summary>
        Public Overrides Function CheckSettings() As String
            If Me.PathToFile = "" Then
                Return "No command line path has been given"

            End If
        End Function


        ''' <summary>
        ''' The settings control edits this instance directly through SynchToEdit.
        ''' </summary>
        Public Overrides Function GetSettingsControl() As TorteTo.SettingsControlBase
            Dim tc As New SettingsControl
            tc.SynchToEdit = Me
            Return tc
        End Function

        Public Overrides Sub Initialize()

        End Sub

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Periodically calls the specified command line and arguments"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "Execute Command Line"
            End Get
        End Property


        ''' <summary>
        ''' Appends the raw output, with no separator, to whatever the body already holds.
        ''' </summary>
        Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
            If Me.IncludeOutputInEmail Then
                Msg.Body &= Me.ProcessOutput
            End If
        End Sub

        ''' <summary>
        ''' The captured text is returned as is, without conversion to HTML.
        ''' </summary>
        Public Overrides Function GetHtmlForPopup() As String
            Return Me.ProcessOutput
        End Function

        ''' <summary>
        ''' Significant only when this run produced output that differs from the previous run's; the
        ''' same listing twice in a row returns False. If CleanUp runs first, the two values are
        ''' equal and this returns False.
        ''' </summary>
        Public Overrides Function ResultsAreSignificant() As Boolean
            Return Me.ProcessOutput <> "" And Me.ProcessOutput <> Me.LastProcessOutput
        End Function

        ''' <summary>
        ''' When the output changed, the acknowledgement flag is cleared so the new result counts as
        ''' unseen; the current output then becomes the baseline for the next run.
        ''' </summary>
        Public Overrides Sub CleanUp()
            If Me.LastProcessOutput <> Me.ProcessOutput Then
                Me.UserHasAcknowledgedResult = False
            End If
            Me.LastProcessOutput = Me.ProcessOutput
        End Sub
    End Class
End Namespace
