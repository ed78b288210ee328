Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports TorteTo
Imports DataTransportAgent
Imports FileSynchLibrary.synchronizeFiles

''' <summary>
''' Part 006: the console's jobs, behind the licence. Main.CurrentSkin is a plain New Skin that
''' grants nothing; the transports are file transports (007) that the tests build, each stored in
''' X/Synchs/n (StorageFolderOnDiskOverride) with the mapping template in X/data. Settings go to a
''' temp folder (XDG_DATA_HOME). Under dotnet test, Application.ExecutablePath is the SDK's
''' testhost.net48.exe, so the plug-in scan beside the exe finds no library here.
''' Run with MONO_IOMAP=all under xvfb-run.
''' </summary>
<Collection("Main")>
Public Class ConsoleTests
    Inherits MainTestBase

    ''' <summary>
    ''' Builds two transports and opens the console. Rows follow the DisplayOrder that AddTransport
    ''' gives, 0 for the first and 1 for the second. Column 1 holds the name and column 3 the next
    ''' run's time.
    ''' </summary>
    <Fact>
    Public Sub ConsoleListsTransportsAndRunsTransportsAndStops()
        ' AddTransport numbers its folders from the base's counter, so A uses Synchs/1, src-1 and
        ' dest-1, and B uses the folders ending in 2.
        Dim A As SynchronizeFiles = AddTransport("First")
        Dim B As SynchronizeFiles = AddTransport("Second")
        Dim F As ViewSynchsForm = OpenConsole()
        Assert.Equal({"First", "Second"}, Rows(F).Cast(Of ListViewItem).Select(Function(LI) LI.SubItems(1).Text).ToArray())
        ' Only the time of day is shown, in 12-hour form, such as "3:05:09 PM", so the date part
        ' of NextSynch is not compared.
        Assert.Equal(A.NextSynch.ToString("h:mm:ss tt"), Rows(F)(0).SubItems(3).Text)

        ' Run Now runs the selected transport only.
        SelectOnly(F, A)
        ' RunAndWait returns only once Main.SystemWorking is false again, so the copy has finished
        ' before the asserts run.
        RunAndWait(Sub() Click(F, "MIRunNow"))
        Assert.True(Copied(A))
        ' B's file is still missing at its destination, which shows that only the selected row was
        ' run.
        Assert.False(Copied(B))

        ' Transport Now sends what is queued without looking for changes: nothing for B yet.
        SelectOnly(F, B)
        RunAndWait(Sub() Click(F, "MITransportNow"))
        Assert.True(Traced.Has("Transporting Second"))
        ' The run is counted even though B had nothing queued and copied nothing.
        Assert.Equal(1, B.SynchsSinceStartup)
        Assert.False(Copied(B))

        ' Stop asks every transport to abort.
        Main.SystemWorking = True
        ' SystemWorking is set true by hand so that Stop has a run to end. Click raises OnClick
        ' directly, which also works while the button is hidden.
        Click(F, "BtnStop")
        Assert.False(Main.SystemWorking)
        ' Stop reaches both transports, not only a selected one.
        Assert.True(A.AbortRequested AndAlso B.AbortRequested)
    End Sub

    ''' <summary>
    ''' The lock file makes the transport locked. The first handler receives the settings form, and
    ''' the Unlock Item box that BtnForceUnlock opens from inside it goes to the second handler,
    ''' which answers Yes.
    ''' </summary>
    <Fact>
    Public Sub EditShowsTheSettingsTabsUnlocksAndSavesToTheTransportFile()
        Dim A As SynchronizeFiles = AddTransport("First")
        ' File.Create returns an open stream. It is closed at once so the file is not held open
        ' and the unlock can delete it.
        File.Create(A.LockFileName).Close()
        Dim F As ViewSynchsForm = OpenConsole()
        SelectOnly(F, A)
        Dim Tabs As New List(Of String)
        Dim Seen As List(Of String) = WithDialogs(
            Sub() Click(F, "MIEdit"),
            Sub(S)
                ' The tab titles are collected from the form before anything is changed.
                For Each P As Crownwood.Magic.Controls.TabPage In Member(Of Crownwood.Magic.Controls.TabControl)(S, "TabControl1").TabPages
                    Tabs.Add(P.Title)
                Next
                Click(S, "BtnForceUnlock")
                Member(Of TextBox)(S, "TxtName").Text = "Renamed"
                ' Daily at 7:30: the radio button picks the daily schedule, and the two boxes give
                ' hour and minute.
                Member(Of RadioButton)(S, "RadDaily").Checked = True
                Member(Of TextBox)(S, "TxtHours").Text = "7"
                Member(Of TextBox)(S, "TxtMinutes").Text = "30"
                Click(S, "BtnSave")
            End Sub,
            Answer(DialogResult.Yes))
        ' Seen(0) belongs to the settings form, so Seen(1) is the unlock box. The caption is the
        ' part before "|".
        Assert.Equal("Unlock Item", Seen(1).Split("|"c)(0))
        For Each T As String In {"General", "Notifications", "Activity Log", "Admin"}
            Assert.Contains(T, Tabs)
        Next
        ' Beyond the four named tabs, at least one more is expected.
        Assert.True(Tabs.Count >= 5, "the plug-in's own settings pages")
        Assert.False(File.Exists(A.LockFileName))
        ' Reload reads the transport file back from disk, so this checks what was saved rather
        ' than the object in memory.
        Dim Saved As SynchronizeBase = Reload(A)
        Assert.Equal("Renamed", Saved.Name)
        Assert.Equal(7, Saved.PollDaily.Hour)
        ' The console row picks up the new name without reopening the console.
        Assert.Equal("Renamed", Rows(F)(0).SubItems(1).Text)
    End Sub

    ''' <summary>
    ''' After the delete is confirmed, the transport must leave three places: its folder on disk,
    ''' Main.CurrentSynchs and the console's list.
    ''' </summary>
    <Fact>
    Public Sub DeleteRemovesTheTransportAndItsFolder()
        Dim A As SynchronizeFiles = AddTransport("First")
        Dim B As SynchronizeFiles = AddTransport("Second")
        Dim F As ViewSynchsForm = OpenConsole()
        SelectOnly(F, A)
        WithDialogs(Sub() Click(F, "MIDelete"), Answer(DialogResult.Yes))
        ' StoragePathOnDisk is a file inside Synchs/n, so its directory is the whole folder of the
        ' transport.
        Assert.False(Directory.Exists(Path.GetDirectoryName(A.StoragePathOnDisk)))
        ' The second transport stays and is the only one left.
        Assert.Equal({B}, Main.CurrentSynchs("").Cast(Of SynchronizeBase).ToArray())
        Assert.Equal(1, Rows(F).Count)
    End Sub

    ''' <summary>
    ''' The plain skin grants nothing, so Copy is refused with a message box. Import is also
    ''' refused, and nothing new reaches disk or memory.
    ''' </summary>
    <Fact>
    Public Sub CopyAndImportKeepToTheLicence()
        Dim A As SynchronizeFiles = AddTransport("First")
        Dim F As ViewSynchsForm = OpenConsole()
        SelectOnly(F, A)
        ' The plain skin allows no new item of any type.
        Dim Seen As List(Of String) = WithDialogs(Sub() Click(F, "MICopySynch"), Answer(DialogResult.No))
        ' Seen(0) is "caption|text", so the phrase may come from either part of the message box.
        Assert.Contains("registered users", Seen(0))

        ' Export puts the transport file on the clipboard; Import offers it and refuses it.
        WithDialogs(Sub() Click(F, "MIExportSynch"), Answer(DialogResult.OK))
        ' Export copies a one-element path array to the clipboard, which is the shape FileDrop
        ' expects.
        Assert.Equal({A.StoragePathOnDisk}, Clipboard.GetData(DataFormats.FileDrop))
        ' The Import item is found by the start of its text in the type menu CMSynchTypes.
        Dim Import As MenuItem = Member(Of ContextMenu)(F, "CMSynchTypes").MenuItems.Cast(Of MenuItem).First(Function(M) M.Text.StartsWith("Import"))
        Dim Offered As String = ""
        ' The handler reads the path the dialog offers, presses &Import and closes the dialog. The
        ' message box that follows is answered OK.
        Seen = WithDialogs(Sub() Import.PerformClick(),
                           Sub(D)
                               Offered = D.Controls.OfType(Of TextBox).First.Text
                               D.Controls.OfType(Of Button).First(Function(B) B.Text = "&Import").PerformClick()
                               D.Close()
                           End Sub,
                           Answer(DialogResult.OK))
        Assert.Equal(A.StoragePathOnDisk, Offered)
        ' Under the test host the plug-in scan finds no library, so the file is not read either.
        Assert.True(Seen(1).Contains("cannot be imported") OrElse Seen(1).Contains("could not be imported"), Seen(1))
        ' Nothing is added: there is still one transport and one storage folder under Synchs.
        Assert.Single(Main.CurrentSynchs(""))
        Assert.Single(Directory.GetDirectories(Path.Combine(Root, "Synchs")))
    End Sub

    ''' <summary>
    ''' Rows of a console that has been closed must not disturb a run started from a new console.
    ''' </summary>
    <Fact>
    Public Sub AClosedConsoleLeavesTheNextRunsGoing()
        Dim A As SynchronizeFiles = AddTransport("First")
        OpenConsole().Close()
        ' The rows of the closed console are still bound to the transport when a new console runs it.
        Dim F As ViewSynchsForm = OpenConsole()
        SelectOnly(F, A)
        RunAndWait(Sub() Click(F, "MIRunNow"))
        Assert.True(Copied(A))
        ' SubItems(4) shows the status, which returns to Idle after the run.
        Assert.Equal("Idle", Rows(F)(0).SubItems(4).Text)
    End Sub

    ''' <summary>
    ''' A copy made from a reloaded transport must get its own folder, must not count as referenced,
    ''' and must leave the first transport's file unchanged.
    ''' </summary>
    <Fact>
    Public Sub ACopyOfAReferencedTransportGetsAFolderOfItsOwn()
        Dim A As SynchronizeFiles = AddTransport("First")
        ' The file text is kept so that saving the copy can be shown not to overwrite it.
        Dim Original As String = File.ReadAllText(A.StoragePathOnDisk)
        ' As Copy makes it once the licence allows it (the plain skin refuses Copy itself).
        Dim Copy As SynchronizeBase = Reload(A)
        Copy.ResetProperties()
        Copy.Name = "Copy of First"
        Copy.SaveToDisk()
        Try
            Assert.False(Copy.IsReferencedSynch)
            Assert.NotEqual(Path.GetDirectoryName(A.StoragePathOnDisk), Path.GetDirectoryName(Copy.StoragePathOnDisk))
            Assert.Equal(Original, File.ReadAllText(A.StoragePathOnDisk))
        Finally
            ' The copy's folder is removed even when an assert fails.
            Directory.Delete(Path.GetDirectoryName(Copy.StoragePathOnDisk), True)
        End Try
    End Sub

    ''' <summary>
    ''' Lists two referenced folders: the existing transport's folder and a path that was never
    ''' created.
    ''' </summary>
    <Fact>
    Public Sub ReferencedFoldersAreSavedAndLoaded()
        Dim A As SynchronizeFiles = AddTransport("Referenced one")
        ' Nothing creates this folder, so it stands for a missing reference.
        Dim Missing As String = Path.Combine(Root, "gone")
        Dim F As ViewSynchsForm = OpenConsole()
        Dim Ref As MenuItem = Member(Of ContextMenu)(F, "CMSynchTypes").MenuItems.Cast(Of MenuItem).First(Function(M) M.Text.StartsWith("Reference"))
        WithDialogs(Sub() Ref.PerformClick(),
                    Sub(D)
                        ' The dialog takes one folder per line.
                        D.Controls.OfType(Of TextBox).First.Text = Path.GetDirectoryName(A.StoragePathOnDisk) & vbCrLf & Missing
                        D.Controls.OfType(Of Button).First(Function(B) B.Text = "&Save").PerformClick()
                    End Sub)
        ' A later session reads both folders back from the settings file.
        Dim Folders As String() = New LocalSettings().GetSetting(LocalSettings.Keys.OtherSynchsToLinkTo, "").Split(Chr(13))
        ' Splitting on Chr(13) leaves the line feed at the start of the second entry, and Trim
        ' removes it.
        Assert.Equal({Path.GetDirectoryName(A.StoragePathOnDisk), Missing}, Folders.Select(Function(S) S.Trim).ToArray())
        ' LoadSynchs read the referenced transport (the licence then keeps it out) and reported the missing one.
        Assert.True(Traced.Has("Your referenced synch '" & Missing & "' does not exist"))
        ' The trace may name either the type or the transport.
        Assert.True(Traced.Has("'SynchronizeFiles'") OrElse Traced.Has("'Referenced one'"))
        ' The referenced transport is read but kept out by the licence, so the list stays empty.
        Assert.Empty(Main.CurrentSynchs(""))
    End Sub

    <Fact>
    Public Sub ClearTransportLogSendsUnchangedFilesAgain()
        Dim A As SynchronizeFiles = AddTransport("First")
        Dim Target As String = Path.Combine(A.DestinationDirectory, "a.txt")
        Dim F As ViewSynchsForm = OpenConsole()
        SelectOnly(F, A)
        ' The first run copies a.txt. After the destination is edited, the second run leaves it
        ' alone because the source has not changed since the last transport.
        RunAndWait(Sub() Click(F, "MIRunNow"))
        File.WriteAllText(Target, "changed at the destination")
        RunAndWait(Sub() Click(F, "MIRunNow"))
        Assert.Equal("changed at the destination", File.ReadAllText(Target))
        ' Clearing the transport log makes the next run treat the unchanged file as new.
        Click(F, "MIClearCache")
        RunAndWait(Sub() Click(F, "MIRunNow"))
        ' "First" is the text that AddTransport wrote into the source file.
        Assert.Equal("First", File.ReadAllText(Target))
    End Sub

    <Fact>
    Public Sub PreviewShowsTheFilesToTransport()
        Dim A As SynchronizeFiles = AddTransport("First")
        Dim F As ViewSynchsForm = OpenConsole()
        SelectOnly(F, A)
        Dim Items As ContextMenu = Member(Of ContextMenu)(F, "CMSynchs")
        ' OnPopup is raised by hand, as it would be before the menu shows, so the menu sets the
        ' Enabled state of its items for the selection.
        GetType(ContextMenu).GetMethod("OnPopup", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(Items, {EventArgs.Empty})
        Assert.True(Member(Of MenuItem)(F, "MIPreviewItem").Enabled)
        Dim Dialog As String = ""
        WithDialogs(Sub() Click(F, "MIPreviewItem"), Sub(D)
                                                         Dialog = D.GetType.Name
                                                         D.Close()
                                                     End Sub)
        ' Only the dialog's type is checked. The handler closes the dialog without confirming
        ' anything.
        Assert.Equal("TransferPreviewForm", Dialog)
        ' A preview copies nothing.
        Assert.False(Copied(A))
    End Sub

    <Fact>
    Public Sub MoveDownSwapsTheOrderAndSavesIt()
        Dim A As SynchronizeFiles = AddTransport("First")
        Dim B As SynchronizeFiles = AddTransport("Second")
        Dim F As ViewSynchsForm = OpenConsole()
        ' The list is sorted on its first column before the move is tried.
        Member(Of SydaRa.Forms.Controls.ListView)(F, "LstSynchs").Sort(0)
        SelectOnly(F, A)
        Click(F, "MIMoveSynchDown")
        Assert.Equal({"Second", "First"}, Rows(F).Cast(Of ListViewItem).Select(Function(LI) LI.SubItems(1).Text).ToArray())
        ' DisplayOrder goes from 0 and 1 to 1 and 0, read from the saved files.
        Assert.Equal(1, Reload(A).DisplayOrder(""))
        Assert.Equal(0, Reload(B).DisplayOrder(""))
    End Sub

    <Fact>
    Public Sub SortByAColumnIsKeptForTheNextConsole()
        ' Beta is added first with DisplayOrder 0, so it heads the list until a column is sorted.
        AddTransport("Beta")
        AddTransport("Alpha")
        Dim F As ViewSynchsForm = OpenConsole()
        Dim Lst As SydaRa.Forms.Controls.ListView = Member(Of SydaRa.Forms.Controls.ListView)(F, "LstSynchs")
        ' The column click is raised by reflection on column 1, the name column, which puts Alpha
        ' first.
        GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Lst, {New ColumnClickEventArgs(1)})
        Assert.Equal("Alpha", Rows(F)(0).SubItems(1).Text)
        F.Close()
        F = OpenConsole()
        ' A new console keeps the name sort instead of going back to DisplayOrder.
        Assert.Equal({"Alpha", "Beta"}, Rows(F).Cast(Of ListViewItem).Select(Function(LI) LI.SubItems(1).Text).ToArray())
    End Sub

    ''' <summary>
    ''' Walks a group through its whole life: create with A only, rename while cancelling the edit,
    ''' then clear.
    ''' </summary>
    <Fact>
    Public Sub GroupsAreCreatedFilledFilteredRenamedAndCleared()
        Dim A As SynchronizeFiles = AddTransport("First")
        Dim B As SynchronizeFiles = AddTransport("Second")
        Dim F As ViewSynchsForm = OpenConsole()
        Dim Groups As ComboBox = Member(Of ComboBox)(F, "DrpGroups")

        ' New group: name it, pick its members, save; the list then shows the group only.
        WithDialogs(Sub() Click(F, "BtnGrpNew"), TypeIn("Sales"))
        SelectOnly(F, A)
        Click(F, "BtnGrpSave")
        ' Membership is checked in memory here, then on disk through Reload on the next line.
        Assert.True(A.IsInUserGroup("Sales") AndAlso Not B.IsInUserGroup("Sales"))
        Assert.True(Reload(A).IsInUserGroup("Sales"))
        Assert.Equal({"First"}, Rows(F).Cast(Of ListViewItem).Select(Function(LI) LI.SubItems(1).Text).ToArray())

        ' Rename it; the edit that follows is cancelled.
        WithDialogs(Sub() Click(F, "BtnGrpEdit"), TypeIn("Ops"))
        ' Cancelling the edit after the rename keeps the new name.
        Click(F, "BtnGrpCancelEdit")
        Assert.True(A.IsInUserGroup("Ops") AndAlso Not A.IsInUserGroup("Sales"))
        ' The group name is stored in the settings under GroupNames.
        Assert.Contains("Ops", Main.Settings.GetSetting(LocalSettings.Keys.GroupNames, ""))

        ' Clear it: the transports stay, the group goes.
        WithDialogs(Sub() Click(F, "BtnGrpClear"), Answer(DialogResult.OK))
        Assert.False(A.IsInUserGroup("Ops"))
        Assert.DoesNotContain("Ops", Groups.Items.Cast(Of String))
        ' Clearing removes the group and its filter, so both rows show again.
        Assert.Equal(2, Rows(F).Count)
    End Sub

    ''' <summary>
    ''' Replaces the base's 60-second timer with a 100 ms one. Only the transport whose NextSynch is
    ''' a minute past should run.
    ''' </summary>
    <Fact>
    Public Sub TimerRunsOnlyTheTransportsThatAreDue()
        Dim Due As SynchronizeFiles = AddTransport("Due")
        Dim Manual As SynchronizeFiles = AddTransport("Manual")
        Dim Later As SynchronizeFiles = AddTransport("Later")
        ' Manual is taken off automatic runs and its next run is computed again.
        Manual.SynchAutomatically = False
        Main.CalculateNextSynch(Manual)
        Due.NextSynch = Date.Now.AddMinutes(-1)
        ' Started here because the base class never starts its own timer.
        Main.SynchTimer = New System.Timers.Timer(100)
        Main.SynchTimer.Start()
        Try
            ' The wait needs both the copy and the end of the run, since SystemWorking alone could
            ' be false before the tick starts.
            Assert.True(WaitFor(Function() Copied(Due) AndAlso Not Main.SystemWorking))
        Finally
            Main.SynchTimer.Stop()
        End Try
        ' Neither the manual transport nor the one not yet due was run.
        Assert.False(Copied(Manual) OrElse Copied(Later))
        ' A finished run schedules the next one.
        Assert.True(Due.NextSynch > Date.Now)
    End Sub

    ''' <summary>
    ''' Calls CalculateNextSynch on a transport that is not added to Main.
    ''' </summary>
    <Fact>
    Public Sub CalculateNextSynchFollowsTheScheduleRules()
        Dim S As New SynchronizeFiles
        S.ForceSynch = True
        S.SynchAutomatically = False
        Main.CalculateNextSynch(S)
        ' A forced transport that is not automatic gets 1/1/2000 as its next run, and the force
        ' flag is cleared.
        Assert.Equal(#1/1/2000#, S.NextSynch)
        Assert.False(S.ForceSynch)

        ' A daily time comes next today if still ahead, else tomorrow.
        S.SynchAutomatically = True
        ' With now at 10:00:00, the -5 case gives 09:55:00, which has passed, so it comes
        ' tomorrow. The +5 case gives 10:05:00 today.
        For Each Offset As Integer In {-5, 5}
            Dim At As Date = Date.Now.AddMinutes(Offset)
            ' Only the time of day of PollDaily counts, so the date is fixed to 1/1/2000.
            S.PollDaily = New Date(2000, 1, 1, At.Hour, At.Minute, At.Second)
            Main.CalculateNextSynch(S)
            Dim Expected As Date = Date.Today.Add(S.PollDaily.TimeOfDay)
            If Expected < Date.Now Then Expected = Expected.AddDays(1)
            Assert.Equal(Expected, S.NextSynch)
        Next

        ' Without a daily time the interval counts from now.
        S.PollDaily = Date.MinValue
        S.PollInterval = 15
        Dim Before As Date = Date.Now
        Main.CalculateNextSynch(S)
        ' The expected value is bounded by the clock read before and after the call.
        Assert.InRange(S.NextSynch, Before.AddMinutes(15), Date.Now.AddMinutes(15))
    End Sub

    ''' <summary>
    ''' The changes are made only in memory. Main.Dispose must write them to each transport's file,
    ''' which Reload then reads.
    ''' </summary>
    <Fact>
    Public Sub ExitSavesEveryTransport()
        Dim A As SynchronizeFiles = AddTransport("First")
        Dim B As SynchronizeFiles = AddTransport("Second")
        A.Name = "First, renamed"
        B.PollInterval = 42
        Main.Dispose()
        Assert.Equal("First, renamed", Reload(A).Name)
        Assert.Equal(42, Reload(B).PollInterval)
    End Sub

End Class
