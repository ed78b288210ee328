' Main console window that lists the configured transport items and lets the user create, import,
' copy, edit, delete, reorder, run and stop them, and filter the list by user-defined groups. Work
' threads report back through the public Update methods, which marshal onto the UI thread with
' Invoke and then leave controls untouched unless the current thread carries MAIN_THREAD_NAME.
' Loading happens in two stages. The Load handler lays out the skin, then a one-shot timer fills
' the type menu, the list and the group drop-down. Each list row holds its SynchronizeBase in Tag
' and listens to that item's status and next-run events, so the list must be rebuilt through
' BindCurrentSynchs, which unsubscribes old rows first. Changes to items, group membership and
' display order are written to disk as they happen, while group names, splitter position and list
' sort are kept in Settings.
Imports System.ComponentModel
Imports SydaRa
Imports SydaRa.Forms
Imports SydaRa.Forms.Controls
Imports SydaRa.Objects

Imports TorteTo

Public Class ViewSynchsForm

    ''' <summary>
    ''' Whether the group panel is open. It is read from Settings on startup, flipped by
    ''' BtnGrpShow_Click, and used by ShowGroups and SetFinalGroupPositions to pick the list height.
    ''' </summary>
    Private GroupPanelIsVisible As Boolean = False

    ''' <summary>
    ''' Reserved first entry of DrpGroups meaning no filter. BindGroups always puts it at index 0,
    ''' and GetCurrentGroupName treats index 0 as the empty group name.
    ''' </summary>
    Private Const ALL_GROUPS_TEXT As String = "View all transport items above"
    Private IsLoaded As Boolean = False
    ''' <summary>
    ''' Red two-pixel pen that PnlTop_Paint uses to frame the list and group panel while a group is
    ''' being edited.
    ''' </summary>
    Private GroupEditingHighlightPen As New Pen(Color.Red, 2)
    Private _IsEditingGroup As Boolean = False

    ''' <summary>
    ''' Switches the form between browsing and group editing. While editing, the drop-down is
    ''' disabled, the group New/Edit/Clear/Help buttons are hidden and Save/Cancel appear. This lets
    ''' the list selection be saved as the group's members without the filter changing underneath
    ''' it.
    ''' </summary>
    Private Property IsEditingGroup() As Boolean
        Get
            Return _IsEditingGroup
        End Get
        Set(ByVal Value As Boolean)
            _IsEditingGroup = Value
            DrpGroups.Enabled = Not _IsEditingGroup
            BtnGrpSave.Visible = _IsEditingGroup
            BtnGrpCancelEdit.Visible = _IsEditingGroup
            BtnGrpClear.Visible = Not _IsEditingGroup
            BtnGrpHelp.Visible = Not _IsEditingGroup
            BtnGrpNew.Visible = Not _IsEditingGroup
            BtnGrpEdit.Visible = Not _IsEditingGroup
            TxtTrace.Enabled = Not _IsEditingGroup
            Dim Ctl As Control
            ' Every other control in PnlTop is locked while editing. The list, the group panel and
            ' the header stay usable because the user must select rows and then press Save or
            ' Cancel.
            For Each Ctl In PnlTop.Controls
                If Not (Ctl Is LstSynchs) And Not (Ctl Is PnlGroups) And Not (Ctl Is PnlHeader) Then
                    Ctl.Enabled = Not _IsEditingGroup
                End If
            Next
            ' Forces a repaint so PnlTop_Paint draws or erases the red editing frame.
            PnlTop.Refresh()
        End Set
    End Property


#Region " Marshallers for thread invocation"

    ''' <summary>
    ''' Delegates are bound once to the private workers so Invoke can call them on the UI thread,
    ''' with the argument boxed in an object array.
    ''' </summary>
    Private Delegate Sub UpdateGUIDelegate(ByVal IsWorking As Boolean)
    Private UpdateGUIMarshaller As New UpdateGUIDelegate(AddressOf _UpdateGUI)

    Private Delegate Sub UpdateSingleSynchStatusDelegate(ByVal Msg As String)
    Private UpdateSingleSynchStatusMarshaller As New UpdateSingleSynchStatusDelegate(AddressOf _UpdateSingleSynchStatus)

    Private Delegate Sub UpdateSingleSynchDateDelegate(ByVal D As Date)
    Private UpdateSingleSynchDateMarshaller As New UpdateSingleSynchDateDelegate(AddressOf _UpdateSingleSynchDate)

#End Region

#Region " Thread safe property settings "

    ''' <summary>
    ''' Can be called from any thread. Off the UI thread, Invoke blocks the caller until the worker
    ''' has run on the thread that owns the form.
    ''' </summary>
    Public Sub UpdateGUI(ByVal SysWorking As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(UpdateGUIMarshaller, New Object() {SysWorking})
        Else
            _UpdateGUI(SysWorking)
        End If
    End Sub

    ''' <summary>
    ''' Swaps the paired start/stop buttons by z-order rather than visibility. BtnStopSynchs and
    ''' BtnStop share the positions of BtnSynch and BtnStart, so BringToFront decides which button
    ''' of each pair the user sees.
    ''' </summary>
    Private Sub _UpdateGUI(ByVal SysWorking As Boolean)
        Dim ThreadName As String = System.Threading.Thread.CurrentThread.Name
        ' Ignores the call unless the running thread is named MAIN_THREAD_NAME, so a call that
        ' arrives here without marshalling changes nothing.
        If ThreadName <> MAIN_THREAD_NAME Then Exit Sub
        SystemWorking1.Visible = SysWorking
        If SysWorking Then
            SystemWorking1.Text = ""
            SystemWorking1.StartWorking()
            BtnStopSynchs.BringToFront()
            BtnStop.BringToFront()
        Else
            SystemWorking1.StopWorking()
            BtnSynch.BringToFront()
            BtnStart.BringToFront()
        End If
        ' Editing, deleting, running, reloading and creating are blocked while work is in
        ' progress. LstSynchs_SelectedIndexChanged later sets the first three from the selection
        ' count alone.
        BtnEdit.Enabled = Not SysWorking
        BtnDelete.Enabled = Not SysWorking
        BtnRunNow.Enabled = Not SysWorking
        BtnReloadSynchs.Enabled = Not SysWorking
        BtnNew.Enabled = Not SysWorking
    End Sub

    ''' <summary>
    ''' In simple mode this handles StatusChanged for every listed item (see CreateListItem), and
    ''' the message reaches LblSynchStatus only when the collection holds exactly one transport.
    ''' </summary>
    Public Sub UpdateSingleSynchStatus(ByVal Msg As String)
        ' A closed console has nothing to show.
        If Me.IsDisposed Then Return
        If Me.InvokeRequired Then
            Me.Invoke(UpdateSingleSynchStatusMarshaller, New Object() {Msg})
        Else
            _UpdateSingleSynchStatus(Msg)
        End If
    End Sub

    Private Sub _UpdateSingleSynchStatus(ByVal Msg As String)
        Dim ThreadName As String = System.Threading.Thread.CurrentThread.Name
        If ThreadName <> MAIN_THREAD_NAME Then Exit Sub
        ' Only the simple single-transport layout shows this label, and only with exactly one
        ' item. With two items the status line keeps its previous text.
        If CurrentSkin.SimpleMode Then
            If CurrentSynchs("_UpdateSingleSynchStatus").Count = 1 Then LblSynchStatus.Text = Msg
        End If
    End Sub

    ''' <summary>
    ''' NextSynchChanged counterpart of UpdateSingleSynchStatus. BindCurrentSynchs also calls it
    ''' directly to fill the label at bind time.
    ''' </summary>
    Public Sub UpdateSingleSynchDate(ByVal D As Date)
        If Me.IsDisposed Then Return
        If Me.InvokeRequired Then
            Me.Invoke(UpdateSingleSynchDateMarshaller, New Object() {D})
        Else
            _UpdateSingleSynchDate(D)
        End If
    End Sub

    Private Sub _UpdateSingleSynchDate(ByVal D As Date)
        Dim ThreadName As String = System.Threading.Thread.CurrentThread.Name
        If ThreadName <> MAIN_THREAD_NAME Then Exit Sub
        If CurrentSkin.SimpleMode Then
            If CurrentSynchs("_updatesynchsynchdate").Count = 1 Then
                ' A date already past clears the label. Otherwise only the time is shown, so 15:05
                ' gives 'Next transport 3:05 PM', with no day part even when the run falls on a
                ' later date.
                If D < Date.Now Then
                    LblNextSynch.Text = ""
                Else
                    LblNextSynch.Text = "Next transport " & D.ToString("h:mm tt")
                End If
            End If
        End If
    End Sub

#End Region

#Region " Constructor etc "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' MICopySynch_Click has no Handles clause, so its Click is wired here once
        ' InitializeComponent has created the menu item.
        AddHandler MICopySynch.Click, AddressOf MICopySynch_Click
    End Sub

#End Region

#Region " Form handling/startup stuff "

    ''' <summary>
    ''' First stage of startup. It clears the trace box, restores the splitter height, lays out the
    ''' skin and loads greyscale images for the header buttons. PnlTop is hidden meanwhile so a
    ''' half-built layout is not drawn. Data binding is left to OnStartupTimerTick.
    ''' </summary>
    Private Sub ViewSynchs_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Cursor.Current = Cursors.WaitCursor
            Me.TxtTrace.Text = ""

            Me.LstSynchs.BringToFront()
            PnlTop.Visible = False

            SystemWorking1.Visible = False

            ' This height is saved by ViewSynchsForm_Closing from Splitter2.SplitPosition. A
            ' result of zero or less leaves the designer height in place.
            Dim YPos As Integer = Conversion.ToInteger(Settings.GetSetting(LocalSettings.Keys.YPositionOfSplitterOnViewSynchsForm, ""))
            If YPos > 0 Then Me.PnlTop.Height = YPos ' use previous form position

            ' The error-log button starts visible only if an error was already recorded;
            ' ShowErrorLogButton changes it later.
            Me.BtnErrorLog.Visible = ErrorTrace.HasError

            SystemWorking1.Text = "Loading form"

            SystemWorking1.Text = "Loading skin"
            LoadSkin()

            BtnStart.LoadGrayScaleImage()
            BtnStop.LoadGrayScaleImage()
            BtnSettings.LoadGrayScaleImage()
            BtnAbout.LoadGrayScaleImage()
            BtnViewLog.LoadGrayScaleImage()
            BtnClearSynchLog.LoadGrayScaleImage()

        Catch ex As Exception
            Trace.WriteLine("Error during startup (" & ex.Message & ")", "error")
        Finally
            ' Runs even after a failure, so the panel hidden above is always shown again.
            Me.PnlTop.Visible = True
            Cursor.Current = Cursors.Default
        End Try

        Try
            ' A 200 ms one-shot timer lets the form finish showing before the slower binding in
            ' OnStartupTimerTick runs on the UI thread.
            Dim T As New System.Windows.Forms.Timer
            T.Interval = 200
            AddHandler T.Tick, AddressOf OnStartupTimerTick
            T.Start()
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "error")
        End Try
    End Sub

    ''' <summary>
    ''' Second stage of startup. The timer is stopped and disposed first so this tick runs only
    ''' once. It fills the New menu and the list, then points a first-time user at New (no items,
    ''' full layout) or at Settings (one item whose CheckSettings returns text, simple layout).
    ''' Finally it restores the group panel state and binds the group drop-down.
    ''' </summary>
    Private Sub OnStartupTimerTick(ByVal Obj As Object, ByVal E As EventArgs)
        Try
            DirectCast(Obj, System.Windows.Forms.Timer).Stop()
            DirectCast(Obj, System.Windows.Forms.Timer).Dispose()
            Cursor.Current = Cursors.WaitCursor
            Me.BindSynchTypes()
            Me.BindCurrentSynchs()
            If Me.LstSynchs.Items.Count = 0 And BtnNew.Visible Then
                SydaRa.Forms.Highlight.ShowHighlight(Me, BtnNew, Highlight.HighlightAlign.Below, "Click the 'New' button to create your first transport", False)
            ElseIf Me.LstSynchs.Items.Count = 1 And CurrentSkin.SimpleMode And BtnSettings.Visible Then
                Try
                    ' Any failure while checking the single item's settings only skips the hint.
                    Dim Synch As SynchronizeBase = Me.LstSynchs.Items(0).Tag
                    If Synch.CheckSettings() <> "" Then
                        SydaRa.Forms.Highlight.ShowHighlight(Me, BtnSettings, Highlight.HighlightAlign.LeftOf, "Click the 'Settings' button to configure your transport", False)
                    End If
                Catch
                End Try
            End If
            GroupPanelIsVisible = Conversion.ToBoolean(Settings.GetSetting(LocalSettings.Keys.GroupPanelIsVisible, "False"))
            ' Setting the property rather than the field runs the setter, so the group buttons
            ' start in browsing state.
            Me.IsEditingGroup = False
            Me.BindGroups()
            SetFinalGroupPositions()
            Me.IsLoaded = True
        Catch ex As Exception
            Trace.WriteLine("The application may not have initialized (" & ex.ToString & ")", "error")
        Finally
            Cursor.Current = Cursors.Default
            ' IsLoaded is set again here so it ends True even when binding throws.
            Me.IsLoaded = True
        End Try
    End Sub

    ''' <summary>
    ''' Lays the form out from CurrentSkin: the title with an optional licensee, the logo size
    ''' driving the header height, the body panel below it, and the header buttons in a row right of
    ''' the logo. Full layout keeps the list, edit buttons and splitter. The simple layout hides
    ''' them, collapses PnlTop and widens the run button. OnSkinChanged calls this again after the
    ''' skin is reset.
    ''' </summary>
    Public Sub LoadSkin()
        Try

            Me.Text = CurrentSkin.Title
            If CurrentSkin.LicensedTo <> "" Then Me.Text &= ", Licensed to " & CurrentSkin.LicensedTo
            Me.PBLogo.Top = 0
            Me.PBLogo.Left = 2
            If CurrentSkin.Logo IsNot Nothing Then
                Me.PBLogo.Width = CurrentSkin.Logo.Width
                Me.PBLogo.Height = CurrentSkin.Logo.Height
                Me.PBLogo.Image = CurrentSkin.Logo
            End If
            Me.PBLogo.BorderStyle = BorderStyle.None
            Me.PnlHeader.Height = PBLogo.Height

            Me.PnlBody.Top = Me.PnlHeader.Top + Me.PnlHeader.Height
            ' Example: a form height of 600 and a body top of 80 give a body height of 490.
            Me.PnlBody.Height = Me.Height - Me.PnlBody.Top - 30 ' handles borders

            ' add logo after height set
            Me.PnlHeader.Controls.Add(Me.PBLogo)

            ' True means the full layout with the transport list, edit buttons and splitter; False
            ' means the single-transport header layout.
            Dim FullLayout As Boolean = Not CurrentSkin.SimpleMode

            Dim Margin As Integer = 10
            BtnStart.Left = Me.PBLogo.Left + Me.PBLogo.Width + Margin
            ' Centres the button vertically in the header: a 60 px header and a 40 px button give
            ' Top 10. Each header button below uses the same formula.
            BtnStart.Top = Conversion.ToInteger((PnlHeader.Height - BtnStart.Height) / 2)
            BtnStop.Left = Me.BtnStart.Left
            BtnStop.Top = Me.BtnStart.Top
            BtnSettings.Left = BtnStart.Left + BtnStart.Width + Margin
            BtnSettings.Top = Conversion.ToInteger((PnlHeader.Height - BtnSettings.Height) / 2)

            BtnAbout.Top = Conversion.ToInteger((PnlHeader.Height - BtnAbout.Height) / 2)

            BtnViewLog.Top = Conversion.ToInteger((Me.PnlHeader.Height - BtnViewLog.Height) / 2)
            BtnClearSynchLog.Top = Conversion.ToInteger((Me.PnlHeader.Height - BtnClearSynchLog.Height) / 2)

            ' center the print and help buttons next to the settings button
            If FullLayout Then
                Me.BtnViewLog.Left = Me.BtnSettings.Left + Me.BtnSettings.Width + Margin
                Me.BtnAbout.Left = Me.BtnViewLog.Left + Me.BtnViewLog.Width + Margin
                Me.BtnSynch.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom
                ' Stretches the run button up to the list with equal gaps. Left 8 and a list Left
                ' of 120 give Width 104, leaving 8 px between button and list.
                BtnSynch.Width = Me.LstSynchs.Left - BtnSynch.Left - BtnSynch.Left
                ' A saved height at or below the splitter's MinExtra would leave no room for the
                ' list, so it is reset to 200, the same floor Splitter2_SplitterMoving applies.
                If Me.PnlTop.Height <= Me.Splitter2.MinExtra Then Me.PnlTop.Height = 200
                Me.Splitter2.Visible = True
            Else
                Me.BtnClearSynchLog.Left = Me.BtnSettings.Left + Me.BtnSettings.Width + Margin
                Me.BtnViewLog.Left = Me.BtnClearSynchLog.Left + Me.BtnClearSynchLog.Width + Margin
                Me.BtnAbout.Left = Me.BtnViewLog.Left + Me.BtnViewLog.Width + Margin

                Me.BtnSynch.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
                ' The run button spans to the right edge of the hidden edit button so it fills the
                ' row.
                BtnSynch.Width = Me.BtnEdit.Left + Me.BtnEdit.Width - BtnSynch.Left
                ' Zero height removes the list area; Splitter2_SplitterMoving allows 0 in simple
                ' mode for the same reason.
                Me.PnlTop.Height = 0
                Me.Splitter2.Visible = False
            End If

            ' The stop button takes the run button's place and _UpdateGUI swaps it in, so it
            ' copies the run button's anchor and width.
            BtnStopSynchs.Anchor = Me.BtnSynch.Anchor
            BtnStopSynchs.Width = BtnSynch.Width

            Me.LblNextSynch.Visible = Not FullLayout
            Me.LblSynchStatus.Visible = Not FullLayout

            Me.LstSynchs.Visible = FullLayout

            BtnEdit.Visible = FullLayout
            ' Clear-log sits in the header only in the simple layout. In the full layout it is
            ' reached through MIClearCache on the list menu.
            BtnClearSynchLog.Visible = Not FullLayout

            BtnDelete.Visible = FullLayout
            BtnRunNow.Visible = FullLayout
            BtnNew.Visible = FullLayout

        Catch ex As Exception
            Trace.WriteLine("The skin could not be loaded (" & ex.ToString & ")", "error")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the list from CurrentSynchs. When RestrictToGroupName is not empty, only members of
    ''' that group are kept. Old rows are unsubscribed from their items' events before the clear;
    ''' otherwise removed rows and this form would keep receiving status and date updates.
    ''' Afterwards it clears the selection CreateListItem leaves behind, refreshes the
    ''' single-transport label and reapplies the saved sort.
    ''' </summary>
    Private Sub BindCurrentSynchs(Optional ByVal RestrictToGroupName As String = "")
        ' Column kinds must match the sub-items CreateListItem adds: order, name, type, next date,
        ' activity.
        Me.LstSynchs.ColumnTypes(0) = ListView.ColumnType.Numeric
        Me.LstSynchs.ColumnTypes(1) = ListView.ColumnType.Alphabetic
        Me.LstSynchs.ColumnTypes(2) = ListView.ColumnType.Alphabetic
        Me.LstSynchs.ColumnTypes(3) = ListView.ColumnType.DateTime
        Me.LstSynchs.ColumnTypes(4) = ListView.ColumnType.Alphabetic

        For Each OldLI As SynchListViewItem In Me.LstSynchs.Items
            Dim OldSynch As SynchronizeBase = OldLI.Tag
            RemoveHandler OldSynch.StatusChanged, AddressOf OldLI.SetStatus
            RemoveHandler OldSynch.NextSynchChanged, AddressOf OldLI.SetDate
            ' These two handlers are only added in simple mode. Removing a handler that was never
            ' added raises no error in Visual Basic, so both are always removed.
            RemoveHandler OldSynch.StatusChanged, AddressOf UpdateSingleSynchStatus
            RemoveHandler OldSynch.NextSynchChanged, AddressOf UpdateSingleSynchDate
        Next
        Me.LstSynchs.Items.Clear()
        Dim C As Integer = 0
        Dim Item As SynchronizeBase
        For Each Item In CurrentSynchs("bind current synchs")
            If RestrictToGroupName = "" OrElse Item.IsInUserGroup(RestrictToGroupName) Then
                C += 1
                ' Progress counts added rows against the whole collection, so a group filter can
                ' show 'Loading transports 3/10' even though fewer than 10 rows will be added.
                Me.SystemWorking1.Text = "Loading transports " & CStr(C) & "/" & CStr(CurrentSynchs("bind current synchs - get progress count").Count)
                Me.SystemWorking1.Refresh()
                Me.CreateListItem(Item)
            End If
        Next
        ' CreateListItem selects each row it adds, and a bulk load should end with nothing
        ' selected.
        LstSynchs.SelectedItems.Clear()
        Try
            ' In simple mode with one item, this fills the next-run label immediately instead of
            ' waiting for the next NextSynchChanged. A failure here only leaves the label unset.
            If CurrentSkin.SimpleMode Then If CurrentSynchs("bind current synch date").Count = 1 Then Me.UpdateSingleSynchDate(DirectCast(CurrentSynchs("uodate synch synch date")(0), SynchronizeBase).NextSynch)
        Catch
        End Try

        Try
            ' Column and direction come from LstSynchs_ColumnClick. The default -1 means nothing
            ' was saved, and the bound order is kept.
            Dim Order As Integer = Conversion.ToInteger(Settings.GetSetting(LocalSettings.Keys.SynchListSortColumn, "-1"))
            If Order >= 0 Then
                Dim Direction As SortOrder = CType([Enum].Parse(GetType(SortOrder), Settings.GetSetting(LocalSettings.Keys.SynchListSortDirection, "Ascending")), SortOrder)
                ' The saved direction is inverted before it goes into ColumnSorts and Sort is
                ' called. Keep this pairing with what LstSynchs_ColumnClick stores, since together
                ' they decide which direction the restored list shows.
                If Direction = SortOrder.Ascending Then
                    Direction = SortOrder.Descending
                Else
                    Direction = SortOrder.Ascending
                End If
                Me.LstSynchs.ColumnSorts(Order) = Direction
                LstSynchs.Sort(Order)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the name and type columns after an edit. The order, date and activity columns are
    ''' left to their own updates.
    ''' </summary>
    Private Sub UpdateListItem(ByVal LI As ListViewItem, ByVal Synch As SynchronizeBase)
        LI.SubItems(1).Text = Synch.Name
        If Synch.IsReferencedSynch Then
            LI.SubItems(2).Text = Synch.SynchName & " (referenced)"
        Else
            LI.SubItems(2).Text = Synch.SynchName
        End If
    End Sub

    ''' <summary>
    ''' Adds one row whose first column is the item's display order in the selected group, so the
    ''' same item can show different numbers under different groups. The row listens to the item's
    ''' status and next-run events, and in simple mode the form's single-transport labels listen
    ''' too. BindCurrentSynchs removes exactly these subscriptions.
    ''' </summary>
    Private Sub CreateListItem(ByVal Synch As SynchronizeBase)
        Dim GroupName As String = GetCurrentGroupName()
        Dim Text As String = Synch.DisplayOrder(GroupName).ToString
        Dim LI As SynchListViewItem = New SynchListViewItem(Text, Me)
        LI.SubItems.Add(Synch.Name)
        If Synch.IsReferencedSynch Then
            LI.SubItems.Add(Synch.SynchName & " (referenced)")
        Else
            LI.SubItems.Add(Synch.SynchName)
        End If
        ' Empty placeholders bring the row to five sub-items, matching the five column types set
        ' in BindCurrentSynchs.
        LI.SubItems.Add("") ' next synch date
        LI.SubItems.Add("") ' activity
        LI.SetDate(Synch.NextSynch)
        LI.SetStatus("Idle")
        LI.Tag = Synch
        Me.LstSynchs.Items.Add(LI)
        ' New rows are selected, so a caller that adds one item leaves it highlighted;
        ' BindCurrentSynchs clears the selection after a bulk load.
        LI.Selected = True
        AddHandler Synch.StatusChanged, AddressOf LI.SetStatus
        AddHandler Synch.NextSynchChanged, AddressOf LI.SetDate
        If CurrentSkin.SimpleMode Then
            AddHandler Synch.StatusChanged, AddressOf UpdateSingleSynchStatus
            AddHandler Synch.NextSynchChanged, AddressOf UpdateSingleSynchDate
        End If
    End Sub

    ''' <summary>
    ''' Builds the New menu from every available type. A first pass decides whether the types span
    ''' more than one group name. If they do, each run of consecutive types with the same group
    ''' becomes a submenu; otherwise the types are listed flat. Example: groups A, A, B give submenu
    ''' A with two entries and submenu B with one. A group name that reappears after another group
    ''' starts a second submenu.
    ''' </summary>
    Private Sub BindSynchTypes()
        Dim ParentMI As MenuItem
        CMSynchTypes.MenuItems.Clear()
        Dim SynchTypes As ArrayList = SynchronizeBase.GetAllSynchTypes(CurrentSkin)
        Dim PrevGroup As String = ""
        Dim HasGroups As Boolean = False
        For Each Item As SynchronizeBase In SynchTypes
            ' While PrevGroup is still empty the item's group is only recorded. So groups '' then
            ' A give HasGroups False, while A then B give True.
            If PrevGroup = "" Then
                PrevGroup = Item.GroupName
            Else
                If PrevGroup <> Item.GroupName Then
                    HasGroups = True
                    Exit For
                End If
            End If
        Next
        PrevGroup = ""
        For Each Item As SynchronizeBase In SynchTypes
            Dim MI As New MenuItem(Item.SynchName)
            AddHandler MI.Click, AddressOf Me.OnCreateNewSynch
            If HasGroups Then

                If Item.GroupName <> PrevGroup Then
                    ' A submenu is added only when the next group starts; the last one is added
                    ' after the loop.
                    If ParentMI IsNot Nothing Then Me.CMSynchTypes.MenuItems.Add(ParentMI)
                    ParentMI = New MenuItem(Item.GroupName)
                End If
                ParentMI.MenuItems.Add(MI)
                PrevGroup = Item.GroupName
            Else
                Me.CMSynchTypes.MenuItems.Add(MI)
            End If

        Next
        If HasGroups AndAlso ParentMI IsNot Nothing Then Me.CMSynchTypes.MenuItems.Add(ParentMI)
        Me.CMSynchTypes.MenuItems.Add("-")
        Me.CMSynchTypes.MenuItems.Add(New MenuItem("Import saved item...", AddressOf Me.OnImportSynch))
        Me.CMSynchTypes.MenuItems.Add(New MenuItem("Reference existing item...", AddressOf Me.OnAddSynchReference))
        Me.CMSynchTypes.MenuItems.Add(New MenuItem("Check online library...", AddressOf Me.OnCheckOnlineLibrary))

        Me.MINew.MenuItems.Clear()
        ' The context menu's items are merged into the main menu's New entry so both offer the
        ' same choices. The Clear first avoids duplicates on rebinding.
        Me.MINew.MergeMenu(Me.CMSynchTypes)
    End Sub

    ''' <summary>
    ''' Opens the referenced-items dialog only when no work is running. After a save it reloads in a
    ''' fixed order: skin and type menu, then the item collection, then the list, so the list is
    ''' bound from the freshly loaded items.
    ''' </summary>
    Private Sub OnAddSynchReference(ByVal sender As Object, ByVal e As EventArgs)
        Dim SynchInfo As ReferencedSynchsForm = Nothing
        Try
            If SystemWorking Then
                MsgBox("Please stop all activity before performing this action", MsgBoxStyle.OkOnly, ApplicationName)
                Exit Sub
            End If

            SynchInfo = New ReferencedSynchsForm
            SynchInfo.ShowDialog()
            If SynchInfo.IsSaved Then
                Me.OnSkinChanged()
                LoadSynchs()
                Me.BindCurrentSynchs()
            End If
        Catch ex As Exception
            MsgBox("The Referenced Items form encountered an error: " & ex.Message & ". You may modify your referenced items by closing down the software and manually editing the Settings.xml file found in your installation folder", MsgBoxStyle.OkOnly, ApplicationName)

        Finally
            ' Disposed in Finally whether or not the dialog threw.
            If SynchInfo IsNot Nothing Then SynchInfo.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Opens the online extension library in the default browser. If that fails, a message box
    ''' shows the same address instead.
    ''' </summary>
    Private Sub OnCheckOnlineLibrary(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Process.Start("http://www.vendor.example/datatransportagent/viewsynchs.aspx")
        Catch ex As Exception
            MsgBox("The Data Transport Agent engine's extremely flexible architecture opens up a limitless number of opportunities to import or synchronize data." & vbCrLf & vbCrLf _
& "Visit http://www.vendor.example/datatransportagent/viewsynchs.aspx to check our online library of Data Transport Agent extensions and plugins", MsgBoxStyle.OkOnly, "Extensions && Plugins")
        End Try
    End Sub

#End Region

#Region " Imports "

    ''' <summary>
    ''' Pauses the scheduling timer while the import dialog is open and restarts it in Finally, even
    ''' after an error. Each item the dialog raises through LoadSynch goes to OnSynchImported.
    ''' </summary>
    Private Sub OnImportSynch(ByVal sender As Object, ByVal e As EventArgs)
        If Not AlertSystemWorkingMsg() Then Exit Sub
        Dim Form As ImportSynchForm = Nothing
        Try
            SynchTimer.Stop()
            Form = New ImportSynchForm("")
            AddHandler Form.LoadSynch, AddressOf OnSynchImported
            Form.ShowDialog()
        Catch ex As Exception
            MsgBox("Your import may have failed (" & ex.Message & ")", MsgBoxStyle.OkOnly, "Import")
            Trace.WriteLine(ex.ToString, "error")
        Finally
            If Form IsNot Nothing Then Form.Dispose()
            SynchTimer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Adds an imported item to the collection, the list and the schedule, in that order. Any
    ''' failure asks the user to restart the application.
    ''' </summary>
    Private Sub OnSynchImported(ByVal NewSynch As SynchronizeBase)
        Try
            AddSynch(NewSynch, "synch imported")
            Me.CreateListItem(NewSynch)
            CalculateNextSynch(NewSynch)
        Catch ex As Exception
            MsgBox("The new item could not be added to your current list. Please restart the application to load your changes", MsgBoxStyle.OkOnly, "Import")
        End Try
    End Sub

    ''' <summary>
    ''' Handles every type entry in the New menu. The entry's text is the type name and, inside a
    ''' submenu, the submenu's text is the group; both must match a type from GetAllSynchTypes. A
    ''' match must pass the licence check, and is then cloned, given the next default display order
    ''' and opened in SettingsForm. Only a saved form goes on to the group prompt, disk, collection,
    ''' list and schedule.
    ''' </summary>
    Private Sub OnCreateNewSynch(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim SynchName As String = DirectCast(sender, MenuItem).Text
        Dim SynchGroup As String = ""
        Try
            Dim ParentMI As Menu = DirectCast(sender, MenuItem).Parent
            ' A parent that is CMSynchTypes itself means an ungrouped entry. Any error here leaves
            ' SynchGroup empty, which matches the type name in every group.
            If ParentMI IsNot Nothing AndAlso ParentMI IsNot CMSynchTypes Then
                SynchGroup = DirectCast(ParentMI, MenuItem).Text
            End If
        Catch ex As Exception
        End Try

        For Each Item As SynchronizeBase In SynchronizeBase.GetAllSynchTypes(CurrentSkin)
            ' check groups
            If Item.SynchName = SynchName AndAlso (SynchGroup = "" Or SynchGroup = Item.GroupName) Then
                ' found item - make sure synch allowed
                If Not LicenceAllowsNewSynch(Item.GetType, "create new synch") Then Exit Sub

                Dim NewSynch As SynchronizeBase
                Try
                    NewSynch = DirectCast(Item.Clone, SynchronizeBase)
                    ' Example: if the highest default order is 7, the new item gets 8 and sorts
                    ' last in the unfiltered list.
                    NewSynch.DisplayOrder("") = SynchronizeBase.GetMaximumDisplayOrder(CurrentSynchs(""), "") + 1
                    Dim SynchForm As New SettingsForm
                    SynchForm.SynchToEdit = NewSynch
                    SynchForm.ShowDialog()
                    If SynchForm.IsSaved Then
                        Try
                            Dim GroupName As String = Me.GetCurrentGroupName()
                            If GroupName <> "" Then
                                ' Yes gives the item the next order in that group and makes it a
                                ' member. No switches the drop-down back to all items, so the new
                                ' row does not land in a filtered list it doesn't belong to.
                                If MsgBox("Would you like to add this item to the current group '" & GroupName & "'", MsgBoxStyle.YesNo, "Add item to group?") = MsgBoxResult.Yes Then
                                    NewSynch.DisplayOrder(GroupName) = SynchronizeBase.GetMaximumDisplayOrder(CurrentSynchs(""), GroupName) + 1
                                    NewSynch.AddUserGroup(GroupName)
                                Else
                                    Me.DrpGroups.SelectedIndex = 0
                                End If
                            End If

                            ' The steps below run in a fixed order: save to disk, Initialize, add
                            ' to the collection, add the list row, then schedule.
                            ' CalculateNextSynch comes last so the row created just before it is
                            ' already subscribed to NextSynchChanged.
                            Cursor.Current = Cursors.WaitCursor

                            ' save the synch to disk
                            NewSynch.SaveToDisk()

                            ' assign handlers
                            NewSynch.Initialize()

                            ' add synch collection
                            AddSynch(NewSynch, "create new synch")

                            ' add to list
                            Me.CreateListItem(NewSynch)

                            'add to schedule
                            CalculateNextSynch(NewSynch)
                        Finally
                            Cursor.Current = Cursors.Default
                        End Try
                    End If
                    SynchForm.Dispose()
                Catch ex As Exception
                    MsgBox("Your item could not be saved (" & ex.Message & ")", MsgBoxStyle.OkOnly, ApplicationName)
                    Trace.WriteLine(ex.Message, "error")
                End Try
            End If
        Next
    End Sub

#End Region

#Region " Context Menu "

    ''' <summary>
    ''' Opens the settings menu near the button's bottom-right corner, 10 px in from each edge.
    ''' </summary>
    Private Sub BtnSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSettings.Click
        Me.CMSettings.Show(Me.BtnSettings, New Point(Me.BtnSettings.Width - 10, Me.BtnSettings.Height - 10))
    End Sub

    ''' <summary>
    ''' Shared by the edit menu items, the edit button and a double-click. In simple mode the only
    ''' row is selected first, since the list is hidden. After the dialog closes, the row text is
    ''' refreshed and the item is written to its storage file, re-initialised and rescheduled. The
    ''' timer is paused throughout and restarted in Finally.
    ''' </summary>
    Private Sub MIEditTransport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIEdit.Click, BtnEdit.Click, MIEditTransport.Click, LstSynchs.DoubleClick
        If CurrentSkin.SimpleMode AndAlso Me.LstSynchs.Items.Count > 0 Then Me.LstSynchs.Items(0).Selected = True
        If Me.LstSynchs.SelectedItems.Count <> 1 Then Exit Sub
        If SystemWorking Then
            MsgBox("Please stop all transport activity before editing an item", MsgBoxStyle.OkOnly, ApplicationName)
            Exit Sub
        End If

        Dim Synch As SynchronizeBase
        Dim SettingsForm As SettingsForm = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor
            SynchTimer.Stop()
            Synch = Me.LstSynchs.SelectedItems(0).Tag
            SettingsForm = New SettingsForm
            SettingsForm.SynchToEdit = Synch
            SettingsForm.ShowDialog()
            Me.UpdateListItem(Me.LstSynchs.SelectedItems(0), Synch)
            ' Saving happens after every dialog close, whether or not anything changed.
            Objects.Serialization.SaveObjectToDisk(Synch, Synch.StoragePathOnDisk, "data")
            Synch.Initialize()
            Trace.WriteLine("If your changes to this transport will greatly affect the amount or type of data that is transferred, it is recommended that you implement a full reset by clearing the transport log", "info")
            CalculateNextSynch(Synch)
        Catch ex As Exception
            MsgBox("Your item may not have saved: " & ex.Message, MsgBoxStyle.OkOnly, ApplicationName)
            Trace.WriteLine(ex.ToString, "error")
        Finally
            Cursor.Current = Cursors.Default
            If SettingsForm IsNot Nothing Then SettingsForm.Dispose()
            SynchTimer.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Enables list menu entries from the selection and the busy flag. Edit, copy and export need
    ''' exactly one row; delete, run, clear and transport need at least one. Move Up needs the row
    ''' not to be first and Move Down not last, so with three rows and the third selected, Up is
    ''' enabled and Down is not.
    ''' </summary>
    Private Sub CMSynchs_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMSynchs.Popup
        Me.MINew.Enabled = Not SystemWorking
        Me.MIEdit.Enabled = Me.LstSynchs.SelectedItems.Count = 1 And Not SystemWorking
        Me.MIDelete.Enabled = Me.LstSynchs.SelectedItems.Count > 0 And Not SystemWorking
        Me.MIRunNow.Enabled = Me.LstSynchs.SelectedItems.Count > 0 And Not SystemWorking
        Me.MIClearCache.Enabled = Me.LstSynchs.SelectedItems.Count > 0 And Not SystemWorking
        Me.MITransportNow.Enabled = Me.LstSynchs.SelectedItems.Count > 0 And Not SystemWorking
        Me.MICopySynch.Enabled = Me.LstSynchs.SelectedItems.Count = 1 And Not SystemWorking
        Me.MIExportSynch.Enabled = Me.LstSynchs.SelectedItems.Count = 1 And Not SystemWorking
        Me.MIMoveSynchUp.Enabled = (Me.LstSynchs.SelectedItems.Count = 1 And Not SystemWorking AndAlso Me.LstSynchs.Items.Count > 0 AndAlso LstSynchs.Items.IndexOf(LstSynchs.SelectedItems(0)) > 0)
        Me.MIMoveSynchDown.Enabled = (Me.LstSynchs.SelectedItems.Count = 1 And Not SystemWorking AndAlso Me.LstSynchs.Items.Count > 0 AndAlso LstSynchs.Items.IndexOf(LstSynchs.SelectedItems(0)) < Me.LstSynchs.Items.Count - 1)

        ' Preview is offered only when the item's runtime type implements IPreviewable, which is
        ' found by scanning its interfaces.
        If Me.LstSynchs.SelectedItems.Count = 1 And Not SystemWorking Then
            Dim Item As SynchronizeBase = Me.LstSynchs.SelectedItems(0).Tag
            Dim Previewable As Boolean = False
            For Each itm As Type In Item.GetType.GetInterfaces
                If itm Is GetType(IPreviewable) Then
                    Previewable = True
                    Exit For
                End If
            Next
            Me.MIPreviewItem.Enabled = Previewable
        Else
            Me.MIPreviewItem.Enabled = False
        End If
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Deletes every selected item: it leaves the collection, a list row is removed, its storage
    ''' folder is deleted with everything inside, and it is disposed. A failure on one item is
    ''' reported and the loop goes on. Afterwards the display orders of the default group and of
    ''' every group the deleted items belonged to are renumbered, and the list is rebound under the
    ''' current filter.
    ''' </summary>
    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIDelete.Click, BtnDelete.Click
        If SystemWorking Then
            MsgBox("Please stop all activity before performing this action", MsgBoxStyle.OkOnly, ApplicationName)
            Exit Sub
        End If
        If Me.LstSynchs.SelectedItems.Count = 0 Then Exit Sub
        If MsgBox("Are you sure you wish to delete the selection?", MsgBoxStyle.YesNo, "Confirm Delete") = MsgBoxResult.No Then Exit Sub
        Dim GroupNames As New ArrayList
        GroupNames.Add("") ' always rebuild the default group
        For Each Item As ListViewItem In Me.LstSynchs.SelectedItems
            Dim Synch As SynchronizeBase = Item.Tag
            Try
                CurrentSynchs("delete synch").Remove(Synch)

                ' mark groups for rebuilding top-most sort index
                For Each GroupName As String In Synch.UserGroups
                    If GroupNames.Contains(GroupName) = False Then
                        GroupNames.Add(GroupName)
                    End If
                Next

                ' remove the display item
                Me.LstSynchs.Items.Remove(Me.LstSynchs.SelectedItems(0))

                ' remove the synch directory
                Dim Directory As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(Synch.StoragePathOnDisk))
                ' Delete(True) is recursive, so the whole folder around the item's storage file
                ' goes, not just the file.
                If Directory.Exists Then Directory.Delete(True)

                ' dispose of properties
                Synch.Dispose()

            Catch ex As Exception
                Dim S As String = "'" & Synch.Name & "' could not be deleted (" & ex.Message & "). Try deleting the item manually from your Synchs directory"
                Trace.WriteLine(S, "error")
                MsgBox(S, MsgBoxStyle.OkOnly, Nothing)
            End Try
        Next

        ' now rebuild the top most items
        For Each GroupName As String In GroupNames
            ' On every pass the collection is read, normalised for one group and written back
            ' through the CurrentSynchs setter.
            Dim Items As ArrayList = CurrentSynchs("")
            SynchronizeBase.NormalizeDisplayOrder(Items, GroupName)
            CurrentSynchs("") = Items
        Next

        ' now rebind all the items
        Me.BindCurrentSynchs(Me.GetCurrentGroupName())
    End Sub

    ''' <summary>
    ''' Forces each selected item, then sorts the whole collection by display order in the current
    ''' group so items run in the order shown, then starts a run.
    ''' </summary>
    Private Sub MIRunNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIRunNow.Click, BtnRunNow.Click
        If Me.LstSynchs.SelectedItems.Count = 0 Then Exit Sub
        If Not AlertSystemWorkingMsg() Then Exit Sub
        Try
            For Each Item As ListViewItem In Me.LstSynchs.SelectedItems
                Dim Synch As SynchronizeBase = Item.Tag
                Synch.ForceSynch = True
            Next
            Dim SortColumn As New SynchronizeBase.SynchronizeComparer(Me.GetCurrentGroupName)
            SortColumn.SortType = SynchronizeBase.SynchronizeComparer.SortTypes.DisplayOrder
            CurrentSynchs("run now - sort").Sort(SortColumn)

            SynchronizeSystem(True)
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "error")
            MsgBox("Your items may not have run (" & ex.Message & ")", MsgBoxStyle.OkOnly, ApplicationName)
        End Try
    End Sub


    ''' <summary>
    ''' Like MIRunNow_Click, but hands the forced items to Upload instead of SynchronizeSystem and
    ''' does not re-sort the collection first.
    ''' </summary>
    Private Sub MITransportNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MITransportNow.Click

        If Me.LstSynchs.SelectedItems.Count = 0 Then Exit Sub

        If AlertSystemWorkingMsg() = False Then
            Exit Sub
        End If

        Try

            Dim item As ListViewItem
            For Each item In LstSynchs.SelectedItems

                Dim synch As SynchronizeBase = item.Tag
                synch.ForceSynch = True

            Next

            Upload(True)


        Catch ex As Exception
            Trace.WriteLine(ex.Message, "error")
            MsgBox("Your items may not have run" & " (" & ex.Message & ")", MsgBoxStyle.OkOnly, ApplicationName)
        End Try


    End Sub

    ''' <summary>
    ''' Clears the transport log of each selected item, or of the only item in simple mode. A
    ''' failure on one item is logged and the rest still run.
    ''' </summary>
    Private Sub MIClearCache_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIClearCache.Click, BtnClearSynchLog.Click
        If CurrentSkin.SimpleMode AndAlso Me.LstSynchs.Items.Count > 0 Then Me.LstSynchs.Items(0).Selected = True
        If Me.LstSynchs.SelectedItems.Count = 0 Then Exit Sub
        If Not AlertSystemWorkingMsg() Then Exit Sub
        For Each Item As ListViewItem In Me.LstSynchs.SelectedItems
            Dim Synch As SynchronizeBase = Item.Tag
            Try
                Trace.WriteLine("Transport log cleared for " & Synch.Name, "info")
                Synch.ClearCache()
            Catch ex As Exception
                Trace.WriteLine("The transport log could not be cleared (" & ex.Message & ")", "error")
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Tracks the selection for the list buttons; _UpdateGUI disables the same buttons while work
    ''' runs.
    ''' </summary>
    Private Sub LstSynchs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstSynchs.SelectedIndexChanged
        BtnEdit.Enabled = Me.LstSynchs.SelectedItems.Count = 1
        BtnDelete.Enabled = Me.LstSynchs.SelectedItems.Count > 0
        BtnRunNow.Enabled = Me.LstSynchs.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' Start / run-all. Only rows currently in the list are considered, so with a group selected
    ''' only that group's members are forced. An item is forced when it runs automatically and has
    ''' not passed its run limit, or always in simple mode. The collection is then sorted by the
    ''' group's display order and a run starts.
    ''' </summary>
    Private Sub BtnSynch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStart.Click, BtnSynch.Click
        Try
            For Each Item As ListViewItem In Me.LstSynchs.Items
                Dim Synch As SynchronizeBase = Item.Tag
                If (Synch.SynchAutomatically And Synch.HasExceededMaxNumberOfSynchs = False) Or CurrentSkin.SimpleMode Then Synch.ForceSynch = True
            Next

            Dim SortColumn As New SynchronizeBase.SynchronizeComparer(Me.GetCurrentGroupName)
            SortColumn.SortType = SynchronizeBase.SynchronizeComparer.SortTypes.DisplayOrder
            CurrentSynchs("btnsynch_click - sort").Sort(SortColumn)

            SynchronizeSystem(True)
        Catch ex As Exception
            Trace.WriteLine("The synchronization may not have completed: " & ex.ToString, "error")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shared SystemWorking flag that the handlers in this form test before acting.
    ''' </summary>
    Private Sub BtnStopSynchs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStopSynchs.Click, BtnStop.Click
        Trace.WriteLine("User abortion triggered", "info")
        SystemWorking = False
    End Sub

    Private Sub MIClearTrace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIClearTrace.Click
        Me.TxtTrace.Text = ""
    End Sub

#End Region

#Region " Skins "

    ''' <summary>
    ''' Resets CurrentSkin before LoadSkin and BindSynchTypes read it, so the layout and the New
    ''' menu follow the changed skin.
    ''' </summary>
    Private Sub OnSkinChanged()
        Try
            CurrentSkin = Nothing
            LoadSkin()
            Me.BindSynchTypes()
        Catch ex As Exception
            MsgBox("Your new skin could not be applied. Try restarting the application", MsgBoxStyle.OkOnly, "Skin Manager")
        End Try
    End Sub

    ''' <summary>
    ''' Each LoadSkin event the skins dialog raises re-applies the skin through OnSkinChanged.
    ''' </summary>
    Private Sub MIEditSkins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIEditSkins.Click
        Dim SkinsForm As SkinsForm = Nothing
        Try
            SkinsForm = New SkinsForm("")
            AddHandler SkinsForm.LoadSkin, AddressOf OnSkinChanged
            SkinsForm.ShowDialog()
        Catch ex As Exception
            MsgBox("There was an error managing your skins (" & ex.Message & ")", MsgBoxStyle.OkOnly, ApplicationName)
        Finally
            If SkinsForm IsNot Nothing Then SkinsForm.Dispose()

        End Try
    End Sub

#End Region

#Region " Help/Error "

    ''' <summary>
    ''' Errors opening the About dialog are ignored; the cursor is restored and the form disposed
    ''' either way.
    ''' </summary>
    Private Sub BtnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAbout.Click
        Dim AboutWindow As AboutForm = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor
            AboutWindow = New AboutForm
            AboutWindow.ShowDialog()
        Catch ex As Exception

        Finally
            Cursor.Current = Cursors.Default
            If AboutWindow IsNot Nothing Then AboutWindow.Dispose()
        End Try
    End Sub


#End Region

#Region " Moved to another computer "

    ''' <summary>
    ''' Puts the item's storage file on the clipboard as a file-drop list, so it can be pasted as a
    ''' file in the shell. The timer is paused only for the copy.
    ''' </summary>
    Private Sub MIExportSynch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIExportSynch.Click
        If Me.LstSynchs.SelectedItems.Count <> 1 Then Exit Sub
        If Not AlertSystemWorkingMsg() Then Exit Sub
        Try
            SynchTimer.Stop()
            Dim Synch As SynchronizeBase = Me.LstSynchs.SelectedItems(0).Tag
            Dim data As New DataObject()
            Dim files() As String = New String() {Synch.StoragePathOnDisk}
            data.SetData(DataFormats.FileDrop, files)
            Clipboard.SetDataObject(data)
            MsgBox("The item has been copied to your clipboard", MsgBoxStyle.OkOnly, ApplicationName)
        Catch ex As Exception
            MsgBox("The item could not be copied (" & ex.Message & ")", MsgBoxStyle.OkOnly, ApplicationName)
        Finally
            SynchTimer.Start()
        End Try
    End Sub


    ''' <summary>
    ''' The licence checks for a new item of this type (created or copied): the type must be allowed,
    ''' and under its count. A refusal offers the website and gives False.
    ''' </summary>
    Private Function LicenceAllowsNewSynch(ByVal SynchType As Type, ByVal Caller As String) As Boolean
        ' The skin must allow the type at all before any counting.
        If Not CurrentSkin.CanCreateSynch(SynchType) Then
            If MsgBox("The Data Transport Agent engine offers an unlimited range of options for registered users.  To find out more about registering or to check our free template library, please visit http://www.vendor.example" & vbCrLf & vbCrLf & "Would you like to check the website now?", MsgBoxStyle.YesNo, ApplicationName) = MsgBoxResult.Yes Then
                System.Diagnostics.Process.Start("http://www.vendor.example/datatransportagent")
            End If
            Return False
        End If

        Dim ItemCount As Integer = 0
        ' Counts items whose runtime type is exactly SynchType; a subclass instance is not
        ' counted. Example: with a maximum of 3 and 3 items of the type already present, the new
        ' item is refused.
        For Each Synchronizer As SynchronizeBase In CurrentSynchs(Caller)
            If Synchronizer.GetType Is SynchType Then ItemCount += 1
        Next
        Dim MaxAllowed As Integer = CurrentSkin.GetMaximumSynchsForType(SynchType)
        If ItemCount >= MaxAllowed Then
            If MsgBox("Congratulations, you have created the maximum number of items (" & MaxAllowed & ") available for this licence.  To find out more about registering or to check our free template library, please visit http://www.vendor.example" & vbCrLf & vbCrLf & "Would you like to check the website now?", MsgBoxStyle.YesNo, ApplicationName) = MsgBoxResult.Yes Then
                System.Diagnostics.Process.Start("http://www.vendor.example/datatransportagent")
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Copies the selected transport as a new one, under the same licence checks as a new item.
    ''' The copy is read back from the saved file rather than cloned in memory, so it shares
    ''' neither the original's event handlers nor its open mapping database.
    ''' </summary>
    Private Sub MICopySynch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.LstSynchs.SelectedItems.Count <> 1 Then Exit Sub
        If Not AlertSystemWorkingMsg() Then Exit Sub
        Dim Synch As SynchronizeBase = Me.LstSynchs.SelectedItems(0).Tag
        If Not LicenceAllowsNewSynch(Synch.GetType, "copy synch") Then Exit Sub

        Try
            Cursor.Current = Cursors.WaitCursor
            SynchTimer.Stop()
            ' The copy comes from the storage file, so it reflects what was last saved to disk.
            Dim NewSynch As SynchronizeBase = SynchronizeBase.LoadSynchFromDisk(Synch.StoragePathOnDisk)
            ' A new creation time gives the copy its own GUID and folder under Synchs.
            NewSynch.ResetProperties()
            NewSynch.Name = "Copy of " & Synch.Name
            ' The copy takes the next default order, so it sorts last in the unfiltered list.
            NewSynch.DisplayOrder("") = SynchronizeBase.GetMaximumDisplayOrder(CurrentSynchs("copy synch - order"), "") + 1
            NewSynch.SaveToDisk()
            NewSynch.Initialize()
            AddSynch(NewSynch, "copy synch - add")
            Me.CreateListItem(NewSynch)
        Catch ex As Exception
            MsgBox("The item could not be copied (" & ex.Message & ")", MsgBoxStyle.OkOnly, ApplicationName)
            Trace.WriteLine(ex.ToString, "error")
        Finally
            Cursor.Current = Cursors.Default
            SynchTimer.Start()
        End Try
    End Sub

#End Region


#Region "Splitter Helper Methods"


    ''' <summary>
    ''' Keeps at least 200 px for the list when it is shown, matching the floor LoadSkin applies; in
    ''' the simple layout the panel may close fully.
    ''' </summary>
    Private Sub Splitter2_SplitterMoving(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter2.SplitterMoving
        Try
            Dim TopY As Integer
            If CurrentSkin.SimpleMode Then
                TopY = 0 ' min pos for linear mode
            Else
                TopY = 200 ' min pos fo synchs visible
            End If
            If e.SplitY < TopY Then e.SplitY = TopY
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Stores the splitter position that ViewSynchs_Load reads back, plus the window state. Errors
    ''' are ignored so closing is never stopped here.
    ''' </summary>
    Private Sub ViewSynchsForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Settings.SetSetting(LocalSettings.Keys.YPositionOfSplitterOnViewSynchsForm, Me.Splitter2.SplitPosition.ToString)
            Settings.SetSetting(LocalSettings.Keys.ViewSynchsWindowState, Me.WindowState.ToString)
        Catch
        End Try
    End Sub

#End Region

#Region " Sort Item via Context Menu "

    Private Sub MIMoveSynchUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIMoveSynchUp.Click

        Try
            ' With no selection, SelectedItems(0) throws and the empty Catch ends the handler
            ' quietly; CMSynchs_Popup also disables this entry in that case.
            Dim SelectedIndex As Integer = LstSynchs.Items.IndexOf(LstSynchs.SelectedItems(0))
            If SelectedIndex <= 0 Then Return
            If LstSynchs.Items.Count <= 1 Then Return

            ' decrement the order index for the selected item and increment the order index for the item above
            Me.SwapSynchListItems(SelectedIndex - 1, SelectedIndex)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub MIMoveSynchDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIMoveSynchDown.Click

        Try
            Dim SelectedIndex As Integer = LstSynchs.Items.IndexOf(LstSynchs.SelectedItems(0))
            If SelectedIndex >= LstSynchs.Items.Count - 1 Then Return
            If LstSynchs.Items.Count <= 1 Then Return

            ' increment the order index for the selected item and decrement the order index for the item below
            Me.SwapSynchListItems(SelectedIndex, SelectedIndex + 1)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Swaps two adjacent rows and their display orders in the current group. It refuses while work
    ''' runs, or unless the list is sorted by column 0 ascending, since only then does a row's index
    ''' match execution order. Each item gets its new row index as its order and is saved. Example:
    ''' swapping rows 2 and 3 leaves orders 2 and 3 on the rows in their new positions. Returns
    ''' False on any refusal or when the selection isn't exactly one row.
    ''' </summary>
    Private Function SwapSynchListItems(ByVal TopIndex As Integer, ByVal BottomIndex As Integer) As Boolean
        Dim Item, Item2 As SynchListViewItem
        If Me.LstSynchs.SelectedItems.Count = 1 Then

            If SystemWorking Then
                MsgBox("Please stop all activity before performing this action", MsgBoxStyle.OkOnly, ApplicationName)
                Return False
            End If
            If Me.LstSynchs.CurrentSortColumn <> 0 OrElse Me.LstSynchs.CurrentSortOrder <> System.Windows.Forms.SortOrder.Ascending Then
                MsgBox("Please order your items by the Execution order by clicking on the left-most column heading", MsgBoxStyle.OkOnly, "Sorting")
                Return False
            End If
            If Math.Min(TopIndex, BottomIndex) < 0 Then Return False
            If Math.Max(TopIndex, BottomIndex) > LstSynchs.Items.Count - 1 Then Return False

            Dim GroupName As String = GetCurrentGroupName()
            Item = LstSynchs.Items(TopIndex)
            Item2 = LstSynchs.Items(BottomIndex)

            ' Removing both rows before inserting keeps both indices valid. Inserting Item2 at the
            ' top slot and then Item at the slot below puts them in swapped order.
            LstSynchs.Items.Remove(Item)
            LstSynchs.Items.Remove(Item2)

            LstSynchs.Items.Insert(TopIndex, Item2)
            LstSynchs.Items.Insert(BottomIndex, Item)

            Dim Synch As SynchronizeBase = Item.Tag
            ' The row now at TopIndex is Item2, so Synch2 is its item.
            Dim Synch2 As SynchronizeBase = LstSynchs.Items(TopIndex).Tag

            Synch.DisplayOrder(GroupName) = BottomIndex
            Synch.SaveToDisk()

            Synch2.DisplayOrder(GroupName) = TopIndex
            Synch2.SaveToDisk()

            LstSynchs.Items(BottomIndex).SubItems(0).Text = Synch.DisplayOrder(GroupName).ToString
            LstSynchs.Items(TopIndex).SubItems(0).Text = Synch2.DisplayOrder(GroupName).ToString

            Return True
        End If
    End Function

#End Region


    ''' <summary>
    ''' Drops the New menu from the button's top-left corner, but not while work runs.
    ''' </summary>
    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        If SystemWorking Then
            MsgBox("Please stop all transport activity before create a new item", MsgBoxStyle.OkOnly, ApplicationName)
            Exit Sub
        End If
        Me.CMSynchTypes.Show(Me.BtnNew, New Point(0, 0))
    End Sub

    ''' <summary>
    ''' Opens the folder that contains LogFile in the shell.
    ''' </summary>
    Private Sub BtnViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnViewLog.Click
        Try
            Process.Start(System.IO.Path.GetDirectoryName(LogFile))
        Catch ex As Exception
            Trace.WriteLine("Your log files could not be opened (" & ex.Message & ")", "error")
        End Try
    End Sub


#Region " Hooks to Main form "

    ''' <summary>
    ''' Delegate and marshaller for ShowErrorLogButton, which may be called from outside the UI
    ''' thread.
    ''' </summary>
    Private Delegate Sub SetBooleanDelegate(ByVal Val As Boolean)
    Dim ShowErrorLogMarshaller As New SetBooleanDelegate(AddressOf _ShowErrorLogButton)


    Public Sub ShowErrorLogButton(ByVal Show As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(ShowErrorLogMarshaller, New Object() {Show})
        Else
            _ShowErrorLogButton(Show)
        End If
    End Sub

    Private Sub _ShowErrorLogButton(ByVal Show As Boolean)
        Me.BtnErrorLog.Visible = Show
    End Sub

    Private Sub BtnErrorLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnErrorLog.Click
        ShowErrorLog()
    End Sub

    ''' <summary>
    ''' The edit-transport entry in the settings menu is only for the simple layout, where there is
    ''' no list to double-click.
    ''' </summary>
    Private Sub CMSettings_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMSettings.Popup
        If CurrentSkin Is Nothing Then Exit Sub
        Me.MIEditTransport.Visible = CurrentSkin.SimpleMode
    End Sub

    Private Sub MIEditGlobalSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIEditGlobalSettings.Click
        EditGlobalSettings()
    End Sub

    ''' <summary>
    ''' Same reload order as after saving referenced items: skin and type menu, then items from
    ''' disk, then the unfiltered list.
    ''' </summary>
    Private Sub BtnReloadSynchs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReloadSynchs.Click
        Try
            If SystemWorking Then
                MsgBox("Please stop all activity before performing this action", MsgBoxStyle.OkOnly, ApplicationName)
                Exit Sub
            End If
            Me.OnSkinChanged()
            LoadSynchs()
            Me.BindCurrentSynchs()
        Catch ex As Exception
            Trace.WriteLine("Could not reload items: " & ex.Message, "error")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The clicked column is recorded before the Try, so it is kept even if the direction cannot be
    ''' read. BindCurrentSynchs uses both values when the list is next bound.
    ''' </summary>
    Private Sub LstSynchs_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LstSynchs.ColumnClick
        Settings.SetSetting(LocalSettings.Keys.SynchListSortColumn, e.Column.ToString)
        Try
            Dim Direction As SortOrder = DirectCast(Me.LstSynchs.ColumnSorts(e.Column), SortOrder)
            Settings.SetSetting(LocalSettings.Keys.SynchListSortDirection, Direction.ToString)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks the busy flag and IPreviewable again at click time rather than relying on the menu's
    ''' enabled state.
    ''' </summary>
    Private Sub MIPreviewItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MIPreviewItem.Click
        If Me.LstSynchs.SelectedItems.Count = 1 And Not SystemWorking Then
            Try
                Dim Item As SynchronizeBase = Me.LstSynchs.SelectedItems(0).Tag
                For Each itm As Type In Item.GetType.GetInterfaces
                    If itm Is GetType(IPreviewable) Then
                        CType(Item, IPreviewable).ShowPreview()
                        Exit Sub
                    End If
                Next
            Catch ex As Exception
                MsgBox("The preview could not be displayed: " & ex.Message, MsgBoxStyle.OkOnly, "Preview Failed")
            End Try
        End If
    End Sub

#Region "Display Groups"

    ''' <summary>
    ''' Animates the list height toward the open or closed target in 4 px steps 10 ms apart, capped
    ''' at 101 steps, then snaps to the exact final size. Example: going from 300 down to 196 takes
    ''' 27 steps, about a quarter second. If the list is already past the target, the loop body
    ''' doesn't run and only the snap applies.
    ''' </summary>
    Private Sub ShowGroups()

        Dim H As Integer = Me.LstSynchs.Height
        Dim Target As Integer = Conversion.ToInteger(IIf(GroupPanelIsVisible, PnlGroups.Top - LstSynchs.Top - 4, BtnSynch.Height))
        Dim Increment As Integer = Conversion.ToInteger(IIf(GroupPanelIsVisible, -4, 4))
        Dim C As Integer = 0

        For Y As Integer = H To Target Step Increment
            C += 1
            Me.LstSynchs.Height = Y
            System.Threading.Thread.Sleep(10)
            If C > 100 Then Exit For
        Next

        SetFinalGroupPositions()

    End Sub

    ''' <summary>
    ''' Sets the exact end state for the group panel. Open leaves the list ending 4 px above
    ''' PnlGroups, closed shrinks it to the run button's height, and the toggle's caption names the
    ''' next action.
    ''' </summary>
    Private Sub SetFinalGroupPositions()
        If GroupPanelIsVisible Then
            Me.LstSynchs.Height = PnlGroups.Top - LstSynchs.Top - 4
            Me.BtnGrpShow.Text = "Hide Groups"
        Else
            Me.LstSynchs.Height = Me.BtnSynch.Height
            Me.BtnGrpShow.Text = "Show Groups"
        End If
    End Sub

    ''' <summary>
    ''' Slides BtnGrpNew in 12 px steps 5 ms apart, with BtnGrpHelp following 4 px to its right.
    ''' With a real group selected it moves right of Cancel; showing all items, it returns to Edit's
    ''' position. It then snaps to the end position.
    ''' </summary>
    Private Sub ShowGroupEditButtons()

        Dim IsGroupSelected As Boolean = GetCurrentGroupName() <> ""

        Dim B As Integer = Me.BtnGrpNew.Left
        Dim Target As Integer = Conversion.ToInteger(IIf(IsGroupSelected, BtnGrpCancelEdit.Left + BtnGrpCancelEdit.Width + 4, BtnGrpEdit.Left))
        Dim Increment As Integer = Conversion.ToInteger(IIf(IsGroupSelected, 12, -12))
        Dim C As Integer = 0

        For X As Integer = B To Target Step Increment
            C += 1
            Me.BtnGrpNew.Left = X
            Me.BtnGrpHelp.Left = Me.BtnGrpNew.Left + Me.BtnGrpNew.Width + 4
            Me.PnlGroups.Refresh()
            System.Threading.Thread.Sleep(5)
            If C > 100 Then Exit For
        Next

        SetFinalGroupEditPositions()

    End Sub

    Private Sub SetFinalGroupEditPositions()
        Dim IsGroupSelected As Boolean = GetCurrentGroupName() <> ""
        If IsGroupSelected Then
            Me.BtnGrpNew.Left = BtnGrpCancelEdit.Left + BtnGrpCancelEdit.Width + 4
        Else
            Me.BtnGrpNew.Left = BtnGrpEdit.Left
        End If
    End Sub

    ''' <summary>
    ''' Toggles the panel, animates it, and saves the new state for the next startup.
    ''' </summary>
    Private Sub BtnGrpShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrpShow.Click
        GroupPanelIsVisible = Not GroupPanelIsVisible
        ShowGroups()
        Settings.SetSetting(LocalSettings.Keys.GroupPanelIsVisible, GroupPanelIsVisible.ToString)
    End Sub

    ''' <summary>
    ''' Adds the name to the drop-down and selects it, which filters the list to the still-empty
    ''' group, then enters membership editing. The name reaches Settings only when BtnGrpSave_Click
    ''' calls SaveGroupNames. The duplicate check compares against the drop-down entries, so it is
    ''' case-sensitive.
    ''' </summary>
    Private Sub BtnGrpNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrpNew.Click
        Dim Value As String = InputBox("What would you like to call your new group?", "New Group")
        If Value = "" Then Exit Sub
        If CheckGroupName(Value) = False Then Exit Sub

        If Me.DrpGroups.Items.Contains(Value) Then
            MsgBox("You already have a group with this name", MsgBoxStyle.OkOnly, "Group Management")
            Exit Sub
        End If

        Me.DrpGroups.Items.Add(Value)
        Me.DrpGroups.SelectedIndex = Me.DrpGroups.Items.Count - 1

        EditGroupMembership()

    End Sub

    ''' <summary>
    ''' Group names are stored together in one setting that BindGroups splits on the pipe, so a name
    ''' containing one would come back as two groups. The equals sign is refused by the same check.
    ''' </summary>
    Private Function CheckGroupName(ByVal GroupName As String) As Boolean
        If GroupName.IndexOf("|"c) <> -1 Then
            MsgBox("Your group names may not contain the pipe | character", MsgBoxStyle.OkOnly, "Group Management")
            Return False
        End If
        If GroupName.IndexOf("="c) <> -1 Then
            MsgBox("Your group names may not contain the equals = character", MsgBoxStyle.OkOnly, "Group Management")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Renames the selected group. Each member item is renamed and saved, the drop-down entry is
    ''' replaced, the names are saved, and the group list is rebuilt with the new name selected
    ''' again. A cancelled input box returns an empty string and ends the handler. Keeping the same
    ''' name skips the rename and goes straight to membership editing.
    ''' </summary>
    Private Sub BtnGrpEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrpEdit.Click
        Dim OldName As String = GetCurrentGroupName()
        Dim Value As String = InputBox("Would you like to change the name of this group?", "Change Group Name?", OldName)
        If Value = "" Then Exit Sub

        If Value <> OldName Then
            If CheckGroupName(Value) = False Then Exit Sub

            ' rename all synchs in memory
            For Each Synch As SynchronizeBase In CurrentSynchs("group edit - change group name")
                If Synch.IsInUserGroup(OldName) Then
                    Synch.ChangeUserGroupName(OldName, Value)
                    Synch.SaveToDisk()
                End If
            Next

            Me.DrpGroups.Items(Me.DrpGroups.Items.IndexOf(Me.DrpGroups.SelectedItem)) = Value
            SaveGroupNames()

            ' BindGroups resets the selection to index 0, so the renamed group is selected again
            ' on the next line.
            BindGroups()
            Me.DrpGroups.SelectedItem = Value
        End If

        EditGroupMembership()
    End Sub

    ''' <summary>
    ''' Shows every item, not just the group's members, and selects those that already belong, so
    ''' the user can add or remove members with Ctrl-click. IsEditingGroup then locks the rest of
    ''' the panel until Save or Cancel. With the all-items entry selected it only asks the user to
    ''' pick a group.
    ''' </summary>
    Private Sub EditGroupMembership()

        SydaRa.Forms.Highlight.ShowHighlight(Me, BtnGrpSave, Highlight.HighlightAlign.LeftOf, "Use the Ctl key to select the items you wish to include in this group, then click the 'Save Group' button below", True)

        Dim GroupName As String = GetCurrentGroupName()
        If GroupName = "" Then
            MsgBox("Please select the group you wish to edit from the drop down list", MsgBoxStyle.OkOnly, "Group Management")

            Exit Sub
        End If
        BindCurrentSynchs()
        LstSynchs.Focus()
        Dim LI As ListViewItem
        For Each LI In Me.LstSynchs.Items
            Dim Synch As SynchronizeBase = LI.Tag
            If Synch.IsInUserGroup(GroupName) Then
                LI.Selected = True
            Else
                LI.Selected = False
            End If
        Next
        Me.IsEditingGroup = True
    End Sub

    ''' <summary>
    ''' Index 0 is the unfiltered view, where clearing or renaming has nothing to act on, so those
    ''' buttons are disabled; any other index filters the list to that group. Other handlers also
    ''' call this directly with Nothing arguments to force a rebind.
    ''' </summary>
    Private Sub DrpGroups_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrpGroups.SelectedIndexChanged
        Dim GroupName As String = ""
        If Me.DrpGroups.SelectedIndex = 0 Then
            ' all items
            Me.BtnGrpClear.Enabled = False
            Me.BtnGrpEdit.Enabled = False
        Else
            GroupName = GetCurrentGroupName()
            Me.BtnGrpClear.Enabled = True
            Me.BtnGrpEdit.Enabled = True
        End If
        BindCurrentSynchs(GroupName)
        ShowGroupEditButtons()
    End Sub

    ''' <summary>
    ''' Removes a group from the drop-down, from every member item on disk and from Settings, then
    ''' returns to the unfiltered view.
    ''' </summary>
    Private Sub BtnGrpClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrpClear.Click
        If Conversion.ToText(Me.DrpGroups.SelectedItem) = ALL_GROUPS_TEXT Then
            MsgBox("This is a reserved group and cannot be cleared", MsgBoxStyle.OkOnly, "Group Management")
            Exit Sub
        End If

        If MsgBox("Clearing a group will not delete your actual transport modules, but simply remove their relationship to each other (as defined through the selected group), and you may re-create this group again at a later date." & vbCrLf & vbCrLf & _
            "Do you wish to remove this group?", MsgBoxStyle.OkCancel, "Group Management") = MsgBoxResult.Cancel Then Exit Sub
        ' Read before the entry is removed, since GetCurrentGroupName works from the current
        ' selection.
        Dim GroupName As String = GetCurrentGroupName()
        Me.DrpGroups.Items.Remove(Me.DrpGroups.SelectedItem)

        ' remove the group from all synchs in memory
        For Each Synch As SynchronizeBase In CurrentSynchs("group clear")
            If Synch.IsInUserGroup(GroupName) Then
                Synch.RemoveUserGroup(GroupName)
                Synch.SaveToDisk()
            End If
        Next

        SaveGroupNames()
        ' BindGroups selects index 0, which may not raise a change event if the index was already
        ' 0, hence the direct call after it.
        BindGroups()
        ' force synchron
        Me.DrpGroups_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub BtnGrpHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrpHelp.Click
        Process.Start("http://www.vendor.example/datatransportagent/aboutgroupmanagement.aspx")
    End Sub

    ''' <summary>
    ''' Reads the stored names, drops empty ones, sorts them with the library comparer and lists
    ''' them after the reserved entry, skipping any already present. That skip also drops the copy
    ''' of the reserved entry that SaveGroupNames writes back. The method ends with index 0
    ''' selected.
    ''' </summary>
    Private Sub BindGroups()
        Dim GroupNames As String = Settings.GetSetting(LocalSettings.Keys.GroupNames, "")
        Dim Names As New ArrayList
        Dim Name As String
        For Each Name In GroupNames.Split("|"c)
            If Name <> "" Then Names.Add(Name)
        Next
        Dim sc As New Library.StringComparer
        Names.Sort(sc)
        ' add default entry - this should never need to be edited
        Me.DrpGroups.Items.Clear()
        Me.DrpGroups.Items.Add(ALL_GROUPS_TEXT)
        For Each Name In Names
            If Name <> "" AndAlso Me.DrpGroups.Items.Contains(Name) = False Then
                Me.DrpGroups.Items.Add(Name)
            End If
        Next
        Me.DrpGroups.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Leaves edit mode and rebinds the group's filtered view, discarding the unsaved selection.
    ''' </summary>
    Private Sub BtnGrpCancelEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrpCancelEdit.Click
        Me.IsEditingGroup = False
        Dim GroupName As String = GetCurrentGroupName()
        BindCurrentSynchs(GroupName)

    End Sub

    ''' <summary>
    ''' Applies the current selection as the group's membership. Newly selected items join with
    ''' orders above the group's current maximum: a maximum of 4 and two new members give 5 and 6.
    ''' Members left unselected are removed. Each changed item is saved, then orders are renumbered,
    ''' group names saved and the filtered view rebound.
    ''' </summary>
    Private Sub BtnGrpSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGrpSave.Click

        ' assumes that is never called when group name is blank
        Dim GroupName As String = GetCurrentGroupName()

        Dim Order As Integer = SynchronizeBase.GetMaximumDisplayOrder(CurrentSynchs("group save"), GroupName)
        For Each LI As ListViewItem In LstSynchs.Items
            Dim Synch As SynchronizeBase = LI.Tag
            If LI.Selected Then
                If Not Synch.IsInUserGroup(GroupName) Then
                    Synch.AddUserGroup(GroupName)
                    Order += 1
                    Synch.DisplayOrder(GroupName) = Order
                    Synch.SaveToDisk()
                End If
            Else
                If Synch.IsInUserGroup(GroupName) Then
                    Synch.RemoveUserGroup(GroupName)
                    Synch.SaveToDisk()
                End If
            End If
        Next
        ' Removals can leave gaps in the group's orders, and normalising closes them.
        SynchronizeBase.NormalizeDisplayOrder(CurrentSynchs("group save - normalize"), GroupName)
        SaveGroupNames()
        Me.IsEditingGroup = False
        DrpGroups.SelectedItem = GroupName
        ' force synchron
        Me.DrpGroups_SelectedIndexChanged(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Writes every drop-down entry, the reserved one included, into the GroupNames setting that
    ''' BindGroups splits on the pipe. A failure is traced and shown but not rethrown.
    ''' </summary>
    Private Sub SaveGroupNames()
        Try
            Dim GroupNames As New SydaRa.Text.StringBuilder("|", 100, True)
            Dim Name As String
            For Each Name In Me.DrpGroups.Items
                GroupNames.Append(Name)
            Next
            Settings.SetSetting(LocalSettings.Keys.GroupNames, GroupNames.ToString)
        Catch ex As Exception
            Dim Msg As String = "Your group names could not be saved: " & ex.Message
            Trace.WriteLine(Msg, "error")
            MsgBox(Msg, MsgBoxStyle.OkOnly, "Group Management")
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 (all items) and -1 (no selection) both give the empty name, which every caller
    ''' treats as no group.
    ''' </summary>
    Private Function GetCurrentGroupName() As String
        If DrpGroups.SelectedIndex > 0 Then
            Return Conversion.ToText(DrpGroups.SelectedItem)
        End If
        Return ""
    End Function

#End Region

    ''' <summary>
    ''' Draws the red frame only while editing; the IsEditingGroup setter refreshes PnlTop so the
    ''' frame appears and disappears. The rectangle starts 2 px outside the list's top-left corner.
    ''' </summary>
    Private Sub PnlTop_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PnlTop.Paint
        If Me.IsEditingGroup Then
            Dim PaddingX As Integer = 2

            Dim R As New Rectangle(((LstSynchs.Left) - PaddingX), ((LstSynchs.Top) - PaddingX), (LstSynchs.Width + (2 * PaddingX)), (PnlGroups.Top + PnlGroups.Height + PaddingX))
            e.Graphics.DrawRectangle(GroupEditingHighlightPen, R)
        End If
    End Sub

#Region " Email Trace "


    ''' <summary>
    ''' Emails the trace box as an HTML message to each address in a semicolon-separated list. The
    ''' prompt defaults to the last address used, or else the admin address. It won't start without
    ''' an SMTP server and a sender address in Settings.
    ''' </summary>
    Private Sub MIEmailTrace_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIEmailTrace.Click

        Dim Email As String = Settings.GetSetting(LocalSettings.Keys.LastLogFileEmailedTo, "")
        If Email = "" Then Email = Settings.GetSetting(LocalSettings.Keys.AdminEmail, "")
        ' check for mail settings
        Dim SmtpServer As String = Settings.GetSetting(LocalSettings.Keys.Email_SmtpServer, "")
        Dim FromAddress As String = Settings.GetSetting(LocalSettings.Keys.Email_FromAddress, "")
        If SmtpServer = "" Or FromAddress = "" Then
            System.Windows.Forms.MessageBox.Show("Before using this function you must specify your global mail settings", "Invalid Mail Server", System.Windows.Forms.MessageBoxButtons.OK)
            Return
        End If

        Email = InputBox("What email address would you like to send this to?", "Email Trace Information", Email)
        If Email = "" Then Exit Sub

        ' Each non-empty trimmed address gets its own message. The first failure is reported and
        ' ends the loop, so later addresses are skipped and the entry is not remembered.
        For Each Addr As String In Email.Split(";"c)
            Addr = Addr.Trim()
            If Addr <> "" Then
                Try
                    Cursor.Current = Cursors.WaitCursor

                    ' create message
                    Using M As New System.Net.Mail.MailMessage(FromAddress, Addr)
                        M.IsBodyHtml = True
                        M.Subject = ApplicationName & " Log File"
                        ' The trace text is HTML-encoded before line feeds become line breaks, so
                        ' angle brackets in log lines show as text.
                        M.Body = "<div style=""font-size:12px;font-family:tahoma, arial, verdana;"">" & System.Net.WebUtility.HtmlEncode(Me.TxtTrace.Text).Replace(vbLf, "<br/>") & "</div>"

                        ' send mail
                        Using Client As New System.Net.Mail.SmtpClient(SmtpServer)
                            Client.Send(M)
                        End Using
                    End Using

                    Trace.WriteLine("Trace information sent to '" & Addr & "'")

                Catch ex As Exception
                    System.Windows.Forms.MessageBox.Show("Sorry, your mail could not be sent to '" & Addr & "': " & ex.Message, "Mail Failed", System.Windows.Forms.MessageBoxButtons.OK)
                    Trace.WriteLine("The log file could not be mailed to '" & Addr & "': " & ex.ToString, "error")
                    Exit Sub
                Finally
                    Cursor.Current = Cursors.Default
                End Try
            End If
        Next
        ' Saves the whole entry as typed, so the next prompt offers the same list.
        Settings.SetSetting(LocalSettings.Keys.LastLogFileEmailedTo, Email)
    End Sub


#End Region

End Class
