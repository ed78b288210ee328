''' <summary>
''' A balloon by the tray icon: a small window in the corner of the working area, above the
''' tray, with an icon, a title and a text. It hides itself after the given time, and a click on
''' it raises BalloonClick. ShowBalloon may be called from any thread.
''' </summary>
Public Class SystemTrayBalloon
    Inherits System.Windows.Forms.Form

    Public Enum EBalloonIcon
        Info
        [Error]
    End Enum

    Public Event BalloonClick(ByVal Obj As Object)

    Private PicIcon As New PictureBox
    Private LblTitle As New Label
    Private LblText As New Label
    Private WithEvents HideTimer As New System.Windows.Forms.Timer
    Private Delegate Sub ShowBalloonDelegate(ByVal Icon As EBalloonIcon, ByVal Text As String, ByVal Title As String, ByVal Milliseconds As Integer)

    Public Sub New()
        MyBase.New()
        Me.FormBorderStyle = FormBorderStyle.None
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.StartPosition = FormStartPosition.Manual
        Me.BackColor = SystemColors.Info
        Me.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        Me.Size = New Size(320, 90)

        PicIcon.SetBounds(10, 10, 32, 32)
        PicIcon.SizeMode = PictureBoxSizeMode.CenterImage
        LblTitle.SetBounds(50, 10, 260, 18)
        LblTitle.Font = New Font(Me.Font, FontStyle.Bold)
        LblText.SetBounds(50, 32, 260, 48)
        Me.Controls.AddRange(New Control() {PicIcon, LblTitle, LblText})
        For Each Ctl As Control In Me.Controls
            AddHandler Ctl.Click, AddressOf OnBalloonClick
        Next
        AddHandler Me.Click, AddressOf OnBalloonClick

        ' The handle is created now, so that calls from other threads can be passed to this one.
        Dim H As IntPtr = Me.Handle
    End Sub

    ''' <summary>
    ''' The balloon is shown without taking the focus.
    ''' </summary>
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub ShowBalloon(ByVal Icon As EBalloonIcon, ByVal Text As String, ByVal Title As String, ByVal Milliseconds As Integer)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New ShowBalloonDelegate(AddressOf ShowBalloon), New Object() {Icon, Text, Title, Milliseconds})
            Exit Sub
        End If
        If Icon = EBalloonIcon.Error Then
            PicIcon.Image = SystemIcons.Error.ToBitmap
        Else
            PicIcon.Image = SystemIcons.Information.ToBitmap
        End If
        LblTitle.Text = Title
        LblText.Text = Text
        ' The window grows with the text and sits in the corner of the working area.
        LblText.Height = TextRenderer.MeasureText(Text, LblText.Font, New Size(LblText.Width, 0), TextFormatFlags.WordBreak).Height + 4
        Me.Height = Math.Max(60, LblText.Top + LblText.Height + 10)
        Dim Area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Me.Location = New Point(Area.Right - Me.Width - 8, Area.Bottom - Me.Height - 8)
        HideTimer.Stop()
        HideTimer.Interval = Math.Max(1, Milliseconds)
        HideTimer.Start()
        Me.Show()
    End Sub

    Private Sub HideTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles HideTimer.Tick
        HideTimer.Stop()
        Me.Hide()
    End Sub

    Private Sub OnBalloonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        HideTimer.Stop()
        Me.Hide()
        RaiseEvent BalloonClick(Me)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Me.Width - 1, Me.Height - 1)
    End Sub

End Class
