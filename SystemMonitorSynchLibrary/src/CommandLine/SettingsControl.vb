' Edits the settings of a CommandLineSynch. On load, each setting is copied into a text box or
' check box, and Save writes them back, converting both seconds fields with
' SydaRa.Conversion.ToInteger. The control scans the executable's folder for libraries whose names
' end in SynchLibrary.dll, creates one instance of each Argument type it finds, and lists their
' descriptions in a context menu. Choosing a menu entry prompts through a fresh instance and puts
' the result into the arguments box. Check boxes enable or disable related fields, and browse
' buttons fill the path boxes through the dialogs' FileOk handlers.
Imports SydaRa
Imports System.IO
Imports DL = SydaRa.DebugLibrary

Namespace CommandLine

    Public Class SettingsControl

        ''' <summary>
        ''' CType makes the base class's SynchToEdit usable as a CommandLineSynch, and it throws
        ''' InvalidCastException if that object is of an unrelated type.
        ''' </summary>
        Private ReadOnly Property Synch() As CommandLineSynch
            Get
                Return CType(Me.SynchToEdit, CommandLineSynch)
            End Get
        End Property

        ''' <summary>
        ''' Holds one instance of each Argument type found. These are used for the menu captions and
        ''' for matching a clicked caption back to its type.
        ''' </summary>
        Private ArgumentTypes As New ArrayList

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.BindArgumentTypes()
            Me.TxtInput.Text = Me.Synch.SendTextToProcess
            Me.TxtPathToFile.Text = Me.Synch.PathToFile
            Me.ChkWaitForExit.Checked = Me.Synch.WaitForExit
            ' Setting Checked raises CheckedChanged only when the value actually changes, so each
            ' handler is called directly to make the enabled state match the loaded value even
            ' when it doesn't change.
            ChkWaitForExit_CheckedChanged(Nothing, Nothing)
            Me.TxtProcessTimeout.Text = Me.Synch.ProcessTimeoutSeconds.ToString
            Me.TxtArguments.Text = Me.Synch.Argument
            Me.TxtSaveOutputFile.Text = Me.Synch.SaveOutputToFileName
            Me.ChkOverwriteOutput.Checked = Me.Synch.OverwriteStandardOutput
            ChkOverwriteOutput_CheckedChanged(Nothing, Nothing)
            Me.ChkOverwriteInput.Checked = Me.Synch.OverwriteStandardInput
            ChkOverwriteInput_CheckedChanged(Nothing, Nothing)
            Me.ChkSaveOutputToDisk.Checked = Me.Synch.SaveOutputToDisk
            ChkSaveOutputToDisk_CheckedChanged(Nothing, Nothing)
            Me.ChkEmailOutput.Checked = Me.Synch.IncludeOutputInEmail
            Me.TxtWaitBeforeSendingText.Text = Me.Synch.ProcessWaitBeforeSendingTextSeconds.ToString
            Me.ChkWaitBeforeSendingText.Checked = Me.Synch.WaitBeforeSendingText
            ChkWaitBeforeSendingText_CheckedChanged(Nothing, Nothing)
        End Sub

        Private Sub BindArgumentTypes()
            Me.ArgumentTypes.Clear()
            Dim Dir As New DirectoryInfo(Path.GetDirectoryName(Application.ExecutablePath))
            Dim File As FileInfo
            ' For example, a file named CommandLineSynchLibrary.dll is loaded by the assembly name
            ' CommandLineSynchLibrary.
            For Each File In Dir.GetFiles("*SynchLibrary.dll")
                Dim AssemblyName As String = Path.GetFileNameWithoutExtension(File.Name)
                Dim Assembly As System.Reflection.Assembly = System.Reflection.Assembly.Load(AssemblyName)
                Try
                    Dim Type As Type
                    For Each Type In Assembly.GetTypes
                        ' Includes the Argument type itself as well as its subclasses. An
                        ' exception while scanning stops the remaining types of that assembly, but
                        ' the instances already added stay in the list.
                        If Type.IsSubclassOf(GetType(Argument)) Or Type.Equals(GetType(Argument)) Then
                            Dim TypeToCreate As String = Type.FullName
                            Dim ArgumentObject As Argument = CType(Assembly.CreateInstance(TypeToCreate), Argument)
                            Me.ArgumentTypes.Add(ArgumentObject)
                        End If
                    Next
                Catch ex As Exception
                    Trace.WriteLine("The argument types in library '" & AssemblyName & "' failed to load: " & ex.Message, "error")
                End Try
            Next

            Dim Arg As Argument
            ' Every menu item shares one click handler, which finds the chosen type again by
            ' comparing the item's text with each Description.
            For Each Arg In Me.ArgumentTypes
                Dim newMItem As New MenuItem
                newMItem.Text = Arg.Description
                AddHandler newMItem.Click, AddressOf Me.OnNewMenuItem_Click
                Me.CMArgs.MenuItems.Add(newMItem)
            Next
        End Sub

        Private Sub OnNewMenuItem_Click(ByVal Obj As Object, ByVal E As EventArgs)
            Dim M As MenuItem = DirectCast(Obj, MenuItem)
            Dim ArgFound As Boolean = False
            Dim Arg As Argument
            For Each Arg In Me.ArgumentTypes
                If Arg.Description = M.Text Then
                    Dim ArgDll As System.Reflection.Assembly = System.Reflection.Assembly.GetAssembly(Arg.GetType)
                    ' A new instance is created for each click, so PromptUser works on it and not
                    ' on the stored instance, which the menu captions depend on.
                    Dim TestArg As Argument = CType(ArgDll.CreateInstance(Arg.GetType.FullName), Argument)
                    If TestArg Is Nothing Then
                        MsgBox("Could not create instance of type '" & Arg.GetType.FullName & "'", MsgBoxStyle.OkOnly, "Create Argument Failed")
                        Return
                    End If
                    ' PromptUser receives the current path to the file. The arguments box is
                    ' replaced only when it returns True; otherwise the existing text is kept.
                    Dim b As Boolean = TestArg.PromptUser(Me.TxtPathToFile.Text)
                    If b Then Me.TxtArguments.Text = TestArg.Value
                    ArgFound = True
                End If
            Next
            ' Reached only when no stored instance has a Description equal to the menu text. If
            ' several instances match, each one prompts in turn and the last accepted value wins.
            If ArgFound = False Then
                MsgBox("Unrecognized command type '" & M.Text & "'", MsgBoxStyle.OkOnly, "Command Line Editor")
            End If
        End Sub


        Public Overrides Sub Save()
            ' Writes every field back, mirroring what the Load handler reads.
            Me.Synch.Argument = Me.TxtArguments.Text
            Me.Synch.PathToFile = Me.TxtPathToFile.Text
            Me.Synch.ProcessTimeoutSeconds = SydaRa.Conversion.ToInteger(Me.TxtProcessTimeout.Text)
            Me.Synch.WaitForExit = Me.ChkWaitForExit.Checked
            Me.Synch.SaveOutputToFileName = Me.TxtSaveOutputFile.Text
            Me.Synch.SaveOutputToDisk = Me.ChkSaveOutputToDisk.Checked
            Me.Synch.OverwriteStandardInput = Me.ChkOverwriteInput.Checked
            Me.Synch.OverwriteStandardOutput = Me.ChkOverwriteOutput.Checked
            Me.Synch.IncludeOutputInEmail = Me.ChkEmailOutput.Checked
            Me.Synch.SendTextToProcess = Me.TxtInput.Text
            Me.Synch.ProcessWaitBeforeSendingTextSeconds = SydaRa.Conversion.ToInteger(Me.TxtWaitBeforeSendingText.Text)
            Me.Synch.WaitBeforeSendingText = Me.ChkWaitBeforeSendingText.Checked
        End Sub

        Private Sub BtnBrowsePathToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowsePathToFile.Click
            Dim x As New OpenFileDialog
            x.Multiselect = False
            ' If GetDirectoryName rejects the text in the box, the exception is ignored and the
            ' dialog opens in its default folder.
            Try
                x.InitialDirectory = Path.GetDirectoryName(Me.TxtPathToFile.Text)
            Catch ex As Exception
                ' Swallow:
            End Try
            ' The text box is filled in the FileOk handler, which runs before ShowDialog returns,
            ' so the dialog can be disposed immediately afterwards.
            AddHandler x.FileOk, AddressOf Me.OnApplicationPathFileSelected
            x.ShowDialog()
            x.Dispose()
        End Sub

        Private Sub OnApplicationPathFileSelected(ByVal Obj As Object, ByVal E As System.ComponentModel.CancelEventArgs)
            Dim x As OpenFileDialog = CType(Obj, OpenFileDialog)
            Try
                ' Only a file that exists on disk replaces the current path.
                If File.Exists(x.FileName) Then
                    Me.TxtPathToFile.Text = x.FileName
                End If
            Catch ex As Exception
                ' Swallow:
            End Try
        End Sub

        Private Sub BtnBrowseOutputFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowseOutputFile.Click
            Dim x As New OpenFileDialog
            x.Multiselect = False
            ' The existence checks are turned off so the user can name an output file that doesn't
            ' exist yet.
            x.CheckFileExists = False
            x.CheckPathExists = False
            Try
                x.InitialDirectory = Path.GetDirectoryName(Me.TxtSaveOutputFile.Text)
            Catch ex As Exception
                ' Swallow:
            End Try
            AddHandler x.FileOk, AddressOf Me.OnOutputPathFileSelected
            x.ShowDialog()
            x.Dispose()
        End Sub

        Private Sub OnOutputPathFileSelected(ByVal Obj As Object, ByVal E As System.ComponentModel.CancelEventArgs)
            Dim x As OpenFileDialog = CType(Obj, OpenFileDialog)
            Try
                ' Any non-empty name is accepted, whether or not the file exists.
                If x.FileName <> "" Then
                    Me.TxtSaveOutputFile.Text = x.FileName
                End If
            Catch ex As Exception
                ' Swallow:
            End Try
        End Sub

        Private Sub BtnAddArgument_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddArgument.Click
            ' Shows the menu 10 pixels in from the button's bottom-right corner, in the button's
            ' own coordinates.
            Me.CMArgs.Show(Me.BtnAddArgument, New Point(Me.BtnAddArgument.Width - 10, Me.BtnAddArgument.Height - 10))
        End Sub

        Private Sub ChkWaitForExit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkWaitForExit.CheckedChanged
            Me.PnlProcessTimeout.Enabled = Me.ChkWaitForExit.Checked
            ' Focus moves to the timeout box only when it becomes enabled.
            If Me.ChkWaitForExit.Checked Then Me.TxtProcessTimeout.Focus()
        End Sub

        Private Sub ChkOverwriteInput_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkOverwriteInput.CheckedChanged
            ' Custom input text is editable only when standard input is being overwritten.
            Me.PnlSendInput.Enabled = Me.ChkOverwriteInput.Checked
            If Me.ChkOverwriteInput.Checked Then Me.TxtInput.Focus()
        End Sub

        Private Sub ChkSaveOutputToDisk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSaveOutputToDisk.CheckedChanged
            Me.TxtSaveOutputFile.Enabled = Me.ChkSaveOutputToDisk.Checked
            Me.BtnBrowseOutputFile.Enabled = Me.ChkSaveOutputToDisk.Checked
            If Me.ChkSaveOutputToDisk.Checked Then Me.TxtSaveOutputFile.Focus()
        End Sub

        Private Sub ChkOverwriteOutput_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkOverwriteOutput.CheckedChanged
            ' Unlike the other toggles, this one moves no focus.
            Me.PnlSaveOutput.Enabled = Me.ChkOverwriteOutput.Checked
        End Sub

        Private Sub LblWaitBeforeSendingText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblWaitBeforeSendingText.Click
            ' Lets the label act as part of the check box. Assigning Checked already raises
            ' CheckedChanged, so the direct call runs the handler a second time, which only
            ' repeats the same Enabled assignment.
            Me.ChkWaitBeforeSendingText.Checked = Not (Me.ChkWaitBeforeSendingText.Checked)
            ChkWaitBeforeSendingText_CheckedChanged(Nothing, Nothing)
        End Sub

        Private Sub ChkWaitBeforeSendingText_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkWaitBeforeSendingText.CheckedChanged
            ' The wait time can be entered only while waiting before sending text is turned on.
            Me.TxtWaitBeforeSendingText.Enabled = Me.ChkWaitBeforeSendingText.Checked
        End Sub
    End Class

End Namespace
