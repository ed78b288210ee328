Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports TorteTo
Imports FileSynchLibrary

''' <summary>
''' Part 007: the file transports run as Main runs them (SynchronizeAndUpdate), with their
''' settings written by the plug-in's own settings control, then the rules they rest on.
''' Each test has its own temp folder X: X/Synchs/1 is the storage folder and
''' X/data/DBSynchMappings_Empty.mdb the mapping database template (two levels above it).
''' Run with MONO_IOMAP=all (the code writes Windows paths) under xvfb-run.
''' </summary>
Public Class FileTransportTests
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own folder under the temp path, and xUnit makes a new instance for
    ''' every test, so no two tests share source, destination, storage or FTP folders.
    ''' </summary>
    Private ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dta-files-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Src As String = Path.Combine(Root, "src")
    Private ReadOnly Dest As String = Path.Combine(Root, "dest")
    ''' <summary>
    ''' Stays Nothing unless the test calls StartFtpServer; Dispose kills it before the folder is
    ''' deleted.
    ''' </summary>
    Private Ftp As Process

    ''' <summary>
    ''' Only the source folder is created here; Dest is left for the transport to create, unless a
    ''' test writes into it first through Write.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Root, "data"))
        File.WriteAllText(Path.Combine(Root, "data", "DBSynchMappings_Empty.mdb"), "")
        Directory.CreateDirectory(Src)
    End Sub

    ''' <summary>
    ''' Both cleanup steps swallow their errors, so a server that has already exited or a folder
    ''' that can't be removed does not turn a passing test into a failure.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Ftp IsNot Nothing Then
            Try
                Ftp.Kill()
                ' Waits at most five seconds for the killed server to exit before Root is deleted.
                Ftp.WaitForExit(5000)
            Catch
            End Try
        End If
        Try
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' The storage override is set before Initialize, so Initialize works in the test's own storage
    ''' folder. CreateDirectory also succeeds when the folder exists, so a second synch in the same
    ''' test shares X/Synchs/1.
    ''' </summary>
    Private Function NewSynch(Of T As {SynchronizeBase, New})() As T
        Dim S As New T
        S.Name = "Test"
        S.StorageFolderOnDiskOverride = Directory.CreateDirectory(Path.Combine(Root, "Synchs", "1")).FullName
        S.Initialize()
        Return S
    End Function

    ''' <summary>
    ''' Folder defaults to Src through If(Folder, Src). RelativePath may hold subfolders, which are
    ''' created first, and an existing file is overwritten. For example, Write("a.txt", "local",
    ''' Dest) replaces Dest/a.txt and gives it the current time.
    ''' </summary>
    Private Sub Write(ByVal RelativePath As String, ByVal Text As String, Optional ByVal Folder As String = Nothing)
        Dim F As String = Path.Combine(If(Folder, Src), RelativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(F))
        File.WriteAllText(F, Text)
    End Sub

    ''' <summary>
    ''' Searches all descendants, not only direct children, and takes the first match. A missing
    ''' name fails with an index error and a wrong type with a cast error, which shows up in the
    ''' test that used it.
    ''' </summary>
    Private Shared Function Find(Of C As Control)(ByVal Parent As Control, ByVal Name As String) As C
        Return DirectCast(Parent.Controls.Find(Name, True)(0), C)
    End Function

    ''' <summary>
    ''' Selects by item text. If the text is not in the list, IndexOf gives -1, which clears the
    ''' selection instead of failing.
    ''' </summary>
    Private Shared Sub Pick(ByVal Parent As Control, ByVal Name As String, ByVal Item As String)
        Dim Drp As ComboBox = Find(Of ComboBox)(Parent, Name)
        Drp.SelectedIndex = Drp.Items.IndexOf(Item)
    End Sub

    ''' <summary>Shows the synch's settings control in a form, lets Edit fill it, then saves it
    ''' as SettingsForm does.</summary>
    Private Shared Sub EditSettings(ByVal S As SynchronizeBase, ByVal Edit As Action(Of Control), Optional ByVal WhileShown As Action(Of Form, Control) = Nothing)
        ' The Using block disposes the host form even when Edit or WhileShown throws.
        Using Host As New Form
            Dim Ctl As SettingsControlBase = S.GetSettingsControl()
            Host.Controls.Add(Ctl)
            Host.Show()
            ' Lets the form handle its pending messages, such as Load, before Edit changes the
            ' fields.
            Application.DoEvents()
            Edit(Ctl)
            ' Save comes before WhileShown, so the synch already holds the edited settings while
            ' the form is still open for WhileShown.
            Ctl.Save()
            If WhileShown IsNot Nothing Then WhileShown(Host, Ctl)
            Host.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same loopback host and account that StartFtpServer gives the server. StartDir is
    ''' relative to the server's folder, so "/up" is the local folder Root/ftp/up.
    ''' </summary>
    Private Sub SetFtp(ByVal C As Control, ByVal Port As Integer, ByVal StartDir As String)
        Find(Of TextBox)(C, "TxtFTPServer").Text = "127.0.0.1"
        Find(Of TextBox)(C, "TxtFTPPort").Text = CStr(Port)
        Find(Of TextBox)(C, "TxtFTPUser").Text = "dta"
        Find(Of TextBox)(C, "TxtFTPPassword").Text = "secret"
        Find(Of TextBox)(C, "TxtFTPStartingDir").Text = StartDir
    End Sub

    ''' <summary>Runs Show while a timer reads the list of the first dialog that opens and closes
    ''' it. Returns the dialog's type name and its first-column texts.</summary>
    Private Shared Function ReadDialog(ByVal Show As Action) As KeyValuePair(Of String, List(Of String))
        ' If no modal form opens while Show runs, this empty name and empty list are what the
        ' function returns.
        Dim Result As New KeyValuePair(Of String, List(Of String))("", New List(Of String))
        ' A Windows Forms timer ticks on the UI thread, and it keeps ticking inside the modal
        ' dialog's own message loop. That lets it read and close the dialog while ShowDialog
        ' blocks Show.
        Dim Tmr As New Timer With {.Interval = 200}
        AddHandler Tmr.Tick, Sub()
                                 ' OpenForms is copied with ToList because closing a form inside
                                 ' the loop would change the collection being enumerated.
                                 For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
                                     ' Only a modal form is taken. The host form from EditSettings
                                     ' is shown modelessly, so it is skipped.
                                     If F.Modal Then
                                         ' The timer is stopped first so a later tick cannot read
                                         ' a second dialog.
                                         Tmr.Stop()
                                         Dim Items As New List(Of String)
                                         ' A modal form without LstFiles still records its type
                                         ' name, with an empty list.
                                         Dim Found As Control() = F.Controls.Find("LstFiles", True)
                                         If Found.Length > 0 Then
                                             For Each I As ListViewItem In DirectCast(Found(0), ListView).Items
                                                 ' Each entry is "first|second" when a second column
                                                 ' exists, for example "new.txt|Modified". The tests
                                                 ' split on "|".
                                                 Items.Add(I.Text & If(I.SubItems.Count > 1, "|" & I.SubItems(1).Text, ""))
                                             Next
                                         End If
                                         Result = New KeyValuePair(Of String, List(Of String))(F.GetType.Name, Items)
                                         ' Closing the modal form ends its ShowDialog, which lets
                                         ' Show return.
                                         F.Close()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        Tmr.Start()
        Try
            Show()
        Finally
            ' The timer is disposed in Finally so it cannot tick into a later test, even if Show
            ' throws.
            Tmr.Dispose()
        End Try
        Return Result
    End Function

    ''' <summary>Starts Debian's pyftpdlib on 127.0.0.1 on a free port, with user dta/secret and
    ''' FtpRoot as its folder. Dispose stops it.</summary>
    Private Function StartFtpServer(ByVal FtpRoot As String) As Integer
        Directory.CreateDirectory(FtpRoot)
        ' Port 0 lets the system choose a free port. The listener is stopped at once so the server
        ' can bind that port.
        Dim L As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        L.Start()
        Dim Port As Integer = DirectCast(L.LocalEndpoint, Net.IPEndPoint).Port
        L.Stop()
        ' Uses /usr/bin/python3 when it exists and otherwise python3 from the PATH. The -w switch
        ' gives the user write permission, which the upload test needs.
        Dim Info As New ProcessStartInfo(If(File.Exists("/usr/bin/python3"), "/usr/bin/python3", "python3"),
            String.Format("-m pyftpdlib -i 127.0.0.1 -p {0} -w -u dta -P secret -d ""{1}""", Port, FtpRoot))
        ' Redirecting output needs UseShellExecute set to False.
        Info.UseShellExecute = False
        Info.RedirectStandardError = True
        Info.RedirectStandardOutput = True
        Ftp = Process.Start(Info)
        ' Both streams are read asynchronously and discarded, so the server never blocks on a full
        ' pipe.
        Ftp.BeginErrorReadLine()
        Ftp.BeginOutputReadLine()
        ' Tries up to 100 connections 100 ms apart, about ten seconds in all. It returns the port
        ' at the first connection that succeeds and closes that probe through Using.
        For i As Integer = 1 To 100
            Try
                Using C As New Net.Sockets.TcpClient("127.0.0.1", Port)
                    Return Port
                End Using
            Catch
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New Exception("The FTP server did not start")
    End Function
#End Region

#Region "One test a job"
    <Fact>
    Public Sub FileTransferCopiesFilteredFilesThenDeletesRemovedOnes()
        Write("a.txt", "a")
        Write("b.log", "b")
        Write(Path.Combine("sub", "c.txt"), "c")
        Dim S As synchronizeFiles.SynchronizeFiles = NewSynch(Of synchronizeFiles.SynchronizeFiles)()
        EditSettings(S, Sub(C)
                            Find(Of TextBox)(C, "TxtSourceDirectory").Text = Src
                            Find(Of TextBox)(C, "TxtDestinationDirectory").Text = Dest
                            Pick(C, "DrpFiles", "Wildcard Match")
                            Find(Of TextBox)(C, "TxtFileFilter").Text = "*.txt"
                            Find(Of CheckBox)(C, "ChkSubDirectories").Checked = True
                            Find(Of CheckBox)(C, "ChkSynchronizeDeletions").Checked = True
                        End Sub)

        S.SynchronizeAndUpdate()
        Assert.Equal("a", File.ReadAllText(Path.Combine(Dest, "a.txt")))
        Assert.Equal("c", File.ReadAllText(Path.Combine(Dest, "sub", "c.txt")))
        Assert.False(File.Exists(Path.Combine(Dest, "b.log")))
        ' The count covers copied files only: a.txt and sub/c.txt make 2.
        Assert.Equal("2 items were synchronized", S.GetHtmlForPopup())

        File.Delete(Path.Combine(Src, "a.txt"))
        S.SynchronizeAndUpdate()
        Assert.False(File.Exists(Path.Combine(Dest, "a.txt")))
        Assert.True(File.Exists(Path.Combine(Dest, "sub", "c.txt")))
        ' sub/c.txt is unchanged, so nothing is copied. The deleted a.txt is reported as one
        ' deleted item.
        Assert.Equal("No items were synchronized and one item was deleted", S.GetHtmlForPopup())
    End Sub

    <Fact>
    Public Sub FileTransferZipsAllFilesThenOnlyTheChangedOnes()
        Write("a.txt", "a")
        Write(Path.Combine("sub", "c.txt"), "c")
        Dim S As synchronizeFiles.SynchronizeFiles = NewSynch(Of synchronizeFiles.SynchronizeFiles)()
        EditSettings(S, Sub(C)
                            ' The trailing separator is kept on purpose: the entry names asserted
                            ' below must still come out relative to the source, such as "a.txt"
                            ' rather than one that starts with a separator.
                            Find(Of TextBox)(C, "TxtSourceDirectory").Text = Src & Path.DirectorySeparatorChar
                            Find(Of TextBox)(C, "TxtDestinationDirectory").Text = Dest
                            Pick(C, "DrpFiles", "All files")
                            Find(Of CheckBox)(C, "ChkZip").Checked = True
                            Find(Of TextBox)(C, "TxtCompressedFileName").Text = "backup"
                            Find(Of ComboBox)(C, "DrpCompressionLevel").SelectedIndex = 9
                            ' The second run of this test expects only changed files in the
                            ' archive with this full-copy choice.
                            Find(Of ComboBox)(C, "DrpFullCopy").SelectedIndex = 1
                        End Sub)
        Dim Zip As String = Path.Combine(Dest, "backup.zip")
        ' Opens the archive afresh on each call, turns "\" into "/" and sorts the names, so the
        ' comparison ignores entry order and separator style.
        Dim Entries = Function()
                          Using Z As New ICSharpCode.SharpZipLib.Zip.ZipFile(Zip)
                              Return Z.Cast(Of ICSharpCode.SharpZipLib.Zip.ZipEntry).Select(Function(E) E.Name.Replace("\", "/")).OrderBy(Function(N) N).ToArray()
                          End Using
                      End Function

        S.SynchronizeAndUpdate()
        Assert.Equal({"a.txt", "sub/c.txt"}, Entries())

        ' Moving a.txt one hour ahead is the only change. The next archive holds a.txt alone, so
        ' it replaces the earlier one and does not add to it; otherwise sub/c.txt would still be
        ' listed.
        File.SetLastWriteTime(Path.Combine(Src, "a.txt"), Date.Now.AddHours(1))
        S.SynchronizeAndUpdate()
        Assert.Equal({"a.txt"}, Entries())
    End Sub

    <Fact>
    Public Sub FtpUploadSendsTheTreeAndARerunSendsNothing()
        Write("a.txt", "a")
        Write(Path.Combine("sub", "c.txt"), "c")
        ' Remote is the local folder behind the FTP path "/up", because the server's folder is
        ' Root/ftp.
        Dim Remote As String = Path.Combine(Root, "ftp", "up")
        Dim Port As Integer = StartFtpServer(Path.Combine(Root, "ftp"))
        ' The upload goes into this folder, which exists before the synch first runs.
        Directory.CreateDirectory(Remote)
        Dim S As FTPUpload.FTPUpload = NewSynch(Of FTPUpload.FTPUpload)()
        EditSettings(S, Sub(C)
                            Find(Of TextBox)(C, "TxtSourceDirectory").Text = Src
                            Pick(C, "DrpFiles", "All files")
                            SetFtp(C, Port, "/up")
                        End Sub)

        S.SynchronizeAndUpdate()
        Assert.Equal("a", File.ReadAllText(Path.Combine(Remote, "a.txt")))
        Assert.Equal("c", File.ReadAllText(Path.Combine(Remote, "sub", "c.txt")))

        ' With the server's copy of a.txt gone and the local file unchanged, the rerun sends
        ' nothing. What is uploaded depends on local changes since the last run, not on what the
        ' server holds.
        File.Delete(Path.Combine(Remote, "a.txt"))
        S.SynchronizeAndUpdate()
        Assert.Equal("No items were synchronized", S.GetHtmlForPopup())
        Assert.False(File.Exists(Path.Combine(Remote, "a.txt")))
    End Sub

    <Fact>
    Public Sub FtpDownloadListsAndFetchesTheTreeThenDeletesFilesGoneFromTheServer()
        Dim Remote As String = Path.Combine(Root, "ftp", "remote")
        Write("a.txt", "a", Remote)
        Write(Path.Combine("sub", "b.txt"), "b", Remote)
        Write(Path.Combine("sub", "deeper", "c.txt"), "c", Remote)
        Dim Port As Integer = StartFtpServer(Path.Combine(Root, "ftp"))
        Dim S As FTPDownload.FTPDownload = NewSynch(Of FTPDownload.FTPDownload)()
        Dim Listed As KeyValuePair(Of String, List(Of String)) = Nothing
        EditSettings(S, Sub(C)
                            Find(Of TextBox)(C, "TxtDestinationDirectory").Text = Dest
                            Pick(C, "DrpFiles", "All files")
                            Find(Of CheckBox)(C, "ChkSubDirectories").Checked = True
                            Find(Of CheckBox)(C, "ChkSynchronizeDeletions").Checked = True
                            SetFtp(C, Port, "/remote")
                        End Sub,
                     Sub(Host, C)
                         ' PerformClick raises Click only when the button can be selected, so the
                         ' tab holding it has to be showing.
                         Find(Of TabControl)(C, "TabControl1").SelectedTab = Find(Of TabPage)(C, "TabSource")
                         Listed = ReadDialog(Sub() Find(Of Button)(C, "BtnTestFiles").PerformClick())
                     End Sub)
        ' "View Selected Files" lists the remote tree.
        Assert.Equal({"\sub\b.txt", "\sub\deeper\c.txt", "a.txt"}, Listed.Value.Select(Function(I) I.Split("|"c)(0)).OrderBy(Function(I) I, StringComparer.Ordinal).ToArray())

        S.SynchronizeAndUpdate()
        Assert.Equal("a", File.ReadAllText(Path.Combine(Dest, "a.txt")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(Dest, "sub", "b.txt")))
        Assert.Equal("c", File.ReadAllText(Path.Combine(Dest, "sub", "deeper", "c.txt")))

        ' With deletions synchronized, a file gone from the server is removed locally on the next
        ' run, and the other files stay.
        File.Delete(Path.Combine(Remote, "sub", "b.txt"))
        S.SynchronizeAndUpdate()
        Assert.False(File.Exists(Path.Combine(Dest, "sub", "b.txt")))
        Assert.True(File.Exists(Path.Combine(Dest, "a.txt")))

        ' Overwrite if newer keeps a local copy newer than the server's file and fetches an older one.
        S.OverwriteType = FTPDownload.FTPDownload.OverwriteTypes.Overwrite_if_newer
        ' The local a.txt gets the current time, so it is newer than the server's copy set one
        ' hour back and must be kept. The local c.txt is set two hours back, older than the
        ' server's, so "c2" must be fetched.
        Write("a.txt", "local", Dest)
        Write("a.txt", "a2", Remote)
        File.SetLastWriteTime(Path.Combine(Remote, "a.txt"), Date.Now.AddHours(-1))
        Write(Path.Combine("sub", "deeper", "c.txt"), "c2", Remote)
        File.SetLastWriteTime(Path.Combine(Remote, "sub", "deeper", "c.txt"), Date.Now.AddHours(-1))
        File.SetLastWriteTime(Path.Combine(Dest, "sub", "deeper", "c.txt"), Date.Now.AddHours(-2))
        S.SynchronizeAndUpdate()
        Assert.Equal("local", File.ReadAllText(Path.Combine(Dest, "a.txt")))
        Assert.Equal("c2", File.ReadAllText(Path.Combine(Dest, "sub", "deeper", "c.txt")))
    End Sub

    <Fact>
    Public Sub PreviewListsTheFilesToCopyAndToDelete()
        Write("old.txt", "o")
        Write("keep.txt", "k")
        Dim S As synchronizeFiles.SynchronizeFiles = NewSynch(Of synchronizeFiles.SynchronizeFiles)()
        S.SourceDirectory = Src
        S.DestinationDirectory = Dest
        S.SynchronizeDeletedFilesFromSource = True
        S.SynchronizeAndUpdate()
        File.Delete(Path.Combine(Src, "old.txt"))
        Write("new.txt", "n")

        Dim Shown = ReadDialog(AddressOf S.ShowPreview)
        Assert.Equal("TransferPreviewForm", Shown.Key)
        Assert.Equal({"new.txt|Modified", "old.txt|Deleted"}, Shown.Value.Select(Function(I) Path.GetFileName(I.Split("|"c)(0)) & "|" & I.Split("|"c)(1)).OrderBy(Function(I) I).ToArray())
    End Sub

    ''' <summary>A starting folder in capitals is taken off the names as any other, and a refused
    ''' login stops the run and leaves nothing for a Transport to delete.</summary>
    <Fact>
    Public Sub FtpDownloadFromACapitalisedFolderKeepsTheLocalFilesWhenTheLoginIsRefused()
        ' The file sits under "Reports" on the server, yet the first run puts it straight into
        ' Dest as q1.txt. This shows the starting folder, capitals included, is removed from the
        ' remote names.
        Write("q1.txt", "q1", Path.Combine(Root, "ftp", "Reports"))
        Dim Port As Integer = StartFtpServer(Path.Combine(Root, "ftp"))
        Dim S As FTPDownload.FTPDownload = NewSynch(Of FTPDownload.FTPDownload)()
        EditSettings(S, Sub(C)
                            Find(Of TextBox)(C, "TxtDestinationDirectory").Text = Dest
                            Pick(C, "DrpFiles", "All files")
                            Find(Of CheckBox)(C, "ChkSynchronizeDeletions").Checked = True
                            SetFtp(C, Port, "/Reports")
                        End Sub)
        S.SynchronizeAndUpdate()
        Assert.Equal("q1", File.ReadAllText(Path.Combine(Dest, "q1.txt")))

        ' A wrong password makes the login fail. The run reports failure through SynchComplete
        ' instead of throwing, and the local copy stays.
        S.Password = "wrong"
        Dim Result As String = ""
        ' Keeps only the message of the last SynchComplete raised.
        AddHandler S.SynchComplete, Sub(X, Success, Msg) Result = Msg
        S.SynchronizeAndUpdate()
        Assert.StartsWith("The files could not be synchronized", Result)
        Assert.True(File.Exists(Path.Combine(Dest, "q1.txt")))
        ' The refused read flags nothing as deleted, so a Transport keeps the local copy.
        S.Transport()
        Assert.True(File.Exists(Path.Combine(Dest, "q1.txt")))
    End Sub

    ''' <summary>The regex library: two items made one after the other keep their own expressions.</summary>
    <Fact>
    Public Sub TheRegexLibraryKeepsEachItemsOwnExpression()
        ' Eight hex characters from a new GUID mark this test's descriptions, so the assertions
        ' and the Finally block touch only the items made here.
        Dim Id As String = Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim Picked As RegexLibraryItem = Nothing
        ' The callback stores the item that the form reports as selected, which the assertions
        ' below compare.
        Using F As New SelectRegexForm(Sub(R) Picked = R, RegexLibraryItem.RegexTypes.FileNameRecognition)
            F.Show()
            Dim Drp As ComboBox = Find(Of ComboBox)(F, "DrpExpressions")
            Try
                For Each Item As String() In {New String() {"Monthly reports " & Id, "report_\d{4}_\d{2}\.csv$"}, New String() {"Text files " & Id, "\.txt$"}}
                    Click(F, "BtnNew")
                    Find(Of TextBox)(F, "TxtDescription").Text = Item(0)
                    Find(Of TextBox)(F, "TxtExpression").Text = Item(1)
                    ' A refusal to save is closed and shows as a missing item.
                    WithDialogs(Sub() Click(F, "BtnSave"))
                Next
                ' The items are taken in the dropdown's order, and the assertion expects the order
                ' they were saved in.
                Dim Made As RegexLibraryItem() = Drp.Items.Cast(Of RegexLibraryItem).Where(Function(R) R.Description.EndsWith(Id)).ToArray
                Assert.Equal({"report_\d{4}_\d{2}\.csv$", "\.txt$"}, Made.Select(Function(R) R.Expression).ToArray)
                ' Selecting an item must both call back with it and load its expression into the
                ' text box.
                Drp.SelectedItem = Made(0)
                Assert.Equal("report_\d{4}_\d{2}\.csv$", Picked.Expression)
                Assert.Equal("report_\d{4}_\d{2}\.csv$", Find(Of TextBox)(F, "TxtExpression").Text)
                ' New, then Cancel, leaves the selection as it was, and Edit shows it again.
                Click(F, "BtnNew")
                Click(F, "BtnCancel")
                Click(F, "BtnEdit")
                Assert.Equal("report_\d{4}_\d{2}\.csv$", Find(Of TextBox)(F, "TxtExpression").Text)
            Finally
                ' Runs even when an assertion fails, so no item from this test is left in the
                ' library on disk.
                For Each R As RegexLibraryItem In Drp.Items.Cast(Of RegexLibraryItem).Where(Function(X) X.Description.EndsWith(Id)).ToList
                    R.DeleteFromDisk()
                Next
            End Try
        End Using
    End Sub

    ''' <summary>"View Selected Files" lists what a regular expression excludes, the library button
    ''' opens the regex library, and the transport copies the same selection.</summary>
    <Fact>
    Public Sub RegexExcludeSelectsTheSameFilesInTheListAndTheTransport()
        Write("a.txt", "a")
        Write("b.log", "b")
        Dim S As synchronizeFiles.SynchronizeFiles = NewSynch(Of synchronizeFiles.SynchronizeFiles)()
        Dim Listed As KeyValuePair(Of String, List(Of String)) = Nothing
        Dim LibraryOpened As Boolean = False
        EditSettings(S, Sub(C)
                            Find(Of TextBox)(C, "TxtSourceDirectory").Text = Src
                            Find(Of TextBox)(C, "TxtDestinationDirectory").Text = Dest
                            Pick(C, "DrpFiles", "Regular expression match")
                            ' The pattern is in capitals but still excludes b.log, both in the
                            ' file list and in the transport, so the match ignores case.
                            Find(Of TextBox)(C, "TxtFileFilter").Text = "\.LOG$"
                            Find(Of RadioButton)(C, "RadExcludeFilter").Checked = True
                        End Sub,
                     Sub(Host, C)
                         Listed = ReadDialog(Sub() Find(Of Button)(C, "BtnTestFiles").PerformClick())
                         Find(Of Button)(C, "BtnRegExLibrary").PerformClick()
                         ' The library form is looked for among the host's owned forms, so the
                         ' button must open it owned by the settings form. Every owned form is
                         ' closed next so none outlives the host.
                         LibraryOpened = Host.OwnedForms.Any(Function(F) TypeOf F Is SelectRegexForm)
                         For Each F As Form In Host.OwnedForms
                             F.Close()
                         Next
                     End Sub)

        Assert.Equal("FileListForm", Listed.Key)
        Assert.Equal({"a.txt"}, Listed.Value.Select(Function(I) Path.GetFileName(I.Split("|"c)(0))).ToArray())
        Assert.True(LibraryOpened)
        S.SynchronizeAndUpdate()
        Assert.True(File.Exists(Path.Combine(Dest, "a.txt")))
        Assert.False(File.Exists(Path.Combine(Dest, "b.log")))
    End Sub
#End Region

#Region "Rules"
    <Fact>
    Public Sub OverwriteIfNewerKeepsANewerDestinationFile()
        Write("newer-there.txt", "source")
        Write("older-there.txt", "source")
        Write("newer-there.txt", "dest", Dest)
        Write("older-there.txt", "dest", Dest)
        File.SetLastWriteTime(Path.Combine(Src, "newer-there.txt"), Date.Now.AddHours(-2))
        File.SetLastWriteTime(Path.Combine(Dest, "newer-there.txt"), Date.Now.AddHours(-1))
        File.SetLastWriteTime(Path.Combine(Dest, "older-there.txt"), Date.Now.AddHours(-3))
        Dim S As synchronizeFiles.SynchronizeFiles = NewSynch(Of synchronizeFiles.SynchronizeFiles)()
        EditSettings(S, Sub(C)
                            Find(Of TextBox)(C, "TxtSourceDirectory").Text = Src
                            Find(Of TextBox)(C, "TxtDestinationDirectory").Text = Dest
                            Pick(C, "DrpFiles", "All files")
                            Pick(C, "DrpOverwrite", "Overwrite if newer")
                        End Sub)

        S.SynchronizeAndUpdate()
        Assert.Equal("dest", File.ReadAllText(Path.Combine(Dest, "newer-there.txt")))
        Assert.Equal("source", File.ReadAllText(Path.Combine(Dest, "older-there.txt")))
    End Sub

    ''' <summary>The merge of source files and mapping rows must agree on order whatever the case of
    ''' the names, or the second run recopies and deletes files.</summary>
    <Fact>
    Public Sub MixedCaseNamesAreNotRecopiedOrDeletedOnTheNextRun()
        ' Ordinal and case-insensitive order disagree on these names. For example, "C.TXT" sorts
        ' before "b.txt" by code ('C' is 0x43 and 'b' is 0x62) but after it when case is ignored.
        ' "Sub" and "sub2" do the same with folders.
        For Each N As String In {"b.txt", "A.txt", "C.TXT", "a_b.txt", Path.Combine("Sub", "d.txt"), Path.Combine("sub2", "E.txt")}
            Write(N, N)
        Next
        Dim S As synchronizeFiles.SynchronizeFiles = NewSynch(Of synchronizeFiles.SynchronizeFiles)()
        S.SourceDirectory = Src & Path.DirectorySeparatorChar
        S.DestinationDirectory = Dest
        S.SynchronizeDeletedFilesFromSource = True

        S.SynchronizeAndUpdate()
        ' The first run copies all six. The second must copy none and, with deletions on, delete
        ' none, leaving six files in Dest.
        Assert.Equal("6 items were synchronized", S.GetHtmlForPopup())
        S.SynchronizeAndUpdate()
        Assert.Equal("No items were synchronized", S.GetHtmlForPopup())
        Assert.Equal(6, Directory.GetFiles(Dest, "*", SearchOption.AllDirectories).Length)
    End Sub

    <Fact>
    Public Sub SavedTransportLoadsBackAsItsOwnTypeWithItsSettings()
        Dim S As FTPUpload.FTPUpload = NewSynch(Of FTPUpload.FTPUpload)()
        S.SourceDirectory = Src
        S.FileFilterType = synchronizeFiles.SynchronizeFiles.FileFilterTypes.Regular_expression_match
        S.FileFilterString = "\.txt$"
        S.ExcludeFilteredFiles = True
        S.Server = "ftp.example"
        S.Port = 2121
        S.Password = "pw"
        S.StartingDirectory = "/in"
        S.Compress = True
        S.AddUserGroup("Ops")
        S.SaveToDisk()

        ' SynchronizeFiles is listed first, so the load has to pick the saved type and not simply
        ' the first candidate.
        Dim Types As New ArrayList From {New synchronizeFiles.SynchronizeFiles, New FTPUpload.FTPUpload, New FTPDownload.FTPDownload}
        Dim L As FTPUpload.FTPUpload = Assert.IsType(Of FTPUpload.FTPUpload)(SynchronizeBase.LoadSynchFromDisk(S.StoragePathOnDisk, Types))
        Assert.Equal(Src, L.SourceDirectory)
        Assert.Equal(synchronizeFiles.SynchronizeFiles.FileFilterTypes.Regular_expression_match, L.FileFilterType)
        Assert.Equal("\.txt$", L.FileFilterString)
        Assert.True(L.ExcludeFilteredFiles)
        ' TransferType was never set on S. FTP comes from the FTPUpload type itself and survives
        ' the round trip.
        Assert.Equal(synchronizeFiles.SynchronizeFiles.TransferTypes.FTP, L.TransferType)
        Assert.Equal({"ftp.example", "pw", "/in"}, {L.Server, L.Password, L.StartingDirectory})
        Assert.Equal(2121, L.Port)
        Assert.True(L.Compress)
        Assert.True(L.IsInUserGroup("Ops"))
    End Sub

    <Fact>
    Public Sub AFreshLockFileStopsTheRunAndAStaleOneDoesNot()
        Write("a.txt", "a")
        Dim S As synchronizeFiles.SynchronizeFiles = NewSynch(Of synchronizeFiles.SynchronizeFiles)()
        S.SourceDirectory = Src
        S.DestinationDirectory = Dest
        ' An empty lock file with the current time counts as fresh, so the run below copies
        ' nothing.
        File.WriteAllText(S.LockFileName, "")

        S.SynchronizeAndUpdate()
        Assert.False(File.Exists(Path.Combine(Dest, "a.txt")))

        ' A lock file two hours old counts as stale, so the run goes ahead.
        File.SetLastWriteTime(S.LockFileName, Date.Now.AddHours(-2))
        S.SynchronizeAndUpdate()
        Assert.True(File.Exists(Path.Combine(Dest, "a.txt")))
        ' The stale lock was taken over for the run and released after it.
        Assert.False(File.Exists(S.LockFileName))
    End Sub

    <Fact>
    Public Sub RunLimitCountsOnlySuccessfulRunsUntilTheCacheIsCleared()
        Write("a.txt", "a")
        Dim S As synchronizeFiles.SynchronizeFiles = NewSynch(Of synchronizeFiles.SynchronizeFiles)()
        S.SourceDirectory = Src
        S.DestinationDirectory = Dest
        S.RestrictNumberOfSynchs = True
        ' The limit is two runs. Only the runs that succeed count toward it.
        S.RestrictNumberOfSynchsTo = 2
        Dim Results As New List(Of String)
        AddHandler S.SynchComplete, Sub(Sy, Ok, Msg) Results.Add(Ok & ": " & Msg)

        S.SynchronizeAndUpdate()
        Assert.False(S.HasExceededMaxNumberOfSynchs)

        S.FileFilterType = synchronizeFiles.SynchronizeFiles.FileFilterTypes.Regular_expression_match
        ' "(" is not a valid regular expression, so this run fails. The failure arrives as the
        ' second SynchComplete message, and the counter stays at 1.
        S.FileFilterString = "("
        S.SynchronizeAndUpdate()
        Assert.StartsWith("False: ", Results(1))
        Assert.Contains("is not a valid regular expression", Results(1))
        Assert.Equal(1, S.SynchsSinceStartup)

        S.FileFilterType = synchronizeFiles.SynchronizeFiles.FileFilterTypes.All_files
        ' This is the second successful run, which reaches the limit of 2. The lock file is still
        ' released afterwards.
        S.SynchronizeAndUpdate()
        Assert.True(S.HasExceededMaxNumberOfSynchs)
        Assert.False(File.Exists(S.LockFileName))

        ' Clearing the cache resets the run count, so the limit no longer applies.
        S.ClearCache()
        Assert.False(S.HasExceededMaxNumberOfSynchs)
    End Sub
#End Region

End Class
