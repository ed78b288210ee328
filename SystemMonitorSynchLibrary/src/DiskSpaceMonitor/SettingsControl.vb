Namespace DiskSpaceMonitor

    ''' <summary>
    ''' Edits a DiskSpaceMonitor. Load copies its settings into the controls, and Save writes them
    ''' back.
    ''' </summary>
    Public Class SettingsControl

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
        End Sub

        ''' <summary>
        ''' SynchToEdit must be a DiskSpaceMonitor, as GetSettingsControl sets it. Any other object
        ''' makes CType throw.
        ''' </summary>
        Private ReadOnly Property Synch() As DiskSpaceMonitor
            Get
                Return CType(SynchToEdit, DiskSpaceMonitor)
            End Get
        End Property

        Private Sub SettingsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            REM Bind the available drives
            BindDrives()

            REM Set up the radio buttons
            RadAlertPercentage.Checked = Synch.SendAlertOnPercentage
            ' The radio buttons share a panel, so if both saved flags are true only RadAlertSize
            ' stays checked.
            RadAlertSize.Checked = Synch.SendAlertOnSize

            REM Enable/disable the input fields accordingly
            RadAlertType_CheckedChanged(Nothing, Nothing)

            REM Set up the 'send alert' checkbox
            ChkSendAlert.Checked = Synch.SendDiskSpaceShortageAlert

            REM Enable/disable notification settings appropriately
            ChkSendAlert_CheckedChanged(Nothing, Nothing)

            REM Set up the alert levels
            TxtRemainingMB.Text = Synch.AlertWhenUnderMB.ToString
            TxtRemainingPercentage.Text = Synch.AlertWhenUnderPercentage.ToString

            REM Bind the drive levels
            Try
                ' Each item's Tag holds the Scripting.Drive stored by BindDrives. If the saved
                ' drive is no longer present, nothing is selected.
                For Each itmThis As ListViewItem In DrpDrives.Items
                    Dim drvThis As Scripting.Drive = CType(itmThis.Tag, Scripting.Drive)

                    If drvThis.DriveLetter = Synch.DriveName Then
                        REM This is the appropriate drive
                        DrpDrives.SelectedIndex = DrpDrives.Items.IndexOf(itmThis)
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' ListViewItems are used so that Tag can carry the Drive object. DisplayMember "Text"
        ''' makes the combo show the label.
        ''' </summary>
        Private Sub BindDrives()
            REM Bind the list of drives to the combo box
            DrpDrives.DisplayMember = "Text"
            DrpDrives.Items.Clear()
            Dim dsoDrives As New Scripting.FileSystemObject
            Try
                For Each dvThis As Scripting.Drive In dsoDrives.Drives
                    REM Add a new list item
                    Try
                        Dim lviThis As New System.Windows.Forms.ListViewItem
                        lviThis.Tag = dvThis
                        lviThis.Text = dvThis.DriveLetter & ": " & dvThis.VolumeName

                        REM Append the UNC if it exists
                        If dvThis.ShareName <> "" Then
                            lviThis.Text &= " (" & dvThis.ShareName & ")"
                        End If


                        DrpDrives.Items.Add(lviThis)
                    Catch ex As Exception
                        REM Just don't add it if we can't describe it
                    End Try
                Next
            Catch ex As Exception
                MsgBox("Your drive list could not be bound: " & ex.Message, MsgBoxStyle.OkOnly, "Drives")
            End Try
        End Sub

        Private Sub ChkSendAlert_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSendAlert.CheckedChanged
            REM Enable or disable the notification settings
            PnlSendAlert.Enabled = ChkSendAlert.Checked
        End Sub

        ''' <summary>
        ''' A drive must be selected. With none, SelectedItem is Nothing and the cast chain throws
        ''' before anything is saved.
        ''' </summary>
        Public Overloads Overrides Sub Save()
            REM Save the drive name
            Synch.DriveName = CType(CType(DrpDrives.SelectedItem, ListViewItem).Tag, Scripting.Drive).DriveLetter

            REM Save the alert types; with the 'send alert' box cleared, neither is engaged
            Synch.SendAlertOnSize = ChkSendAlert.Checked AndAlso RadAlertSize.Checked
            Synch.SendAlertOnPercentage = ChkSendAlert.Checked AndAlso RadAlertPercentage.Checked

            REM Save the alert levels
            Synch.AlertWhenUnderPercentage = SydaRa.Conversion.ToDouble(TxtRemainingPercentage.Text)
            Synch.AlertWhenUnderMB = SydaRa.Conversion.ToDouble(TxtRemainingMB.Text)
        End Sub

        Private Sub RadAlertType_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadAlertPercentage.CheckedChanged, RadAlertSize.CheckedChanged
            REM Enable or disable space remaining levels based on selected alert types
            TxtRemainingPercentage.Enabled = RadAlertPercentage.Checked
            TxtRemainingMB.Enabled = RadAlertSize.Checked
        End Sub

    End Class


End Namespace
