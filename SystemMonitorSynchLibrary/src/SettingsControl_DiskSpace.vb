#If Target <> "xp_service" Then
''' <summary>
''' Edits a DiskSpace step. Load copies its settings into the controls, and Save writes them back.
''' A blank threshold is saved as -1, which CheckSettings reports as not supplied.
''' </summary>
Public Class SettingsControl_DiskSpace

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private ReadOnly Property Synch() As DiskSpace
        Get
            Return CType(SynchToEdit, DiskSpace)
        End Get
    End Property

    Private Sub SettingsControl_DiskSpace_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TxtDiskLetter.Text = Synch.DiskLetter
        If Synch.MinSpaceGigabytes > -1 Then TxtMinSpaceGigabytes.Text = Synch.MinSpaceGigabytes.ToString
        If Synch.MaxUsedPercent > -1 Then TxtMaxUsedPercent.Text = Synch.MaxUsedPercent.ToString
        ChkUseWMI.Checked = Synch.UseWMI
    End Sub

    Public Overrides Sub Save()
        Synch.DiskLetter = Trim(TxtDiskLetter.Text)
        If Trim(TxtMinSpaceGigabytes.Text) = "" Then
            Synch.MinSpaceGigabytes = -1
        Else
            Synch.MinSpaceGigabytes = SydaRa.Conversion.ToInteger(TxtMinSpaceGigabytes.Text)
        End If
        If Trim(TxtMaxUsedPercent.Text) = "" Then
            Synch.MaxUsedPercent = -1
        Else
            Synch.MaxUsedPercent = SydaRa.Conversion.ToInteger(TxtMaxUsedPercent.Text)
        End If
        Synch.UseWMI = ChkUseWMI.Checked
    End Sub

End Class
#End If
