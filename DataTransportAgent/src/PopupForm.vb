' Shows a rounded, gradient-filled notification popup whose body is HTML loaded into a WebBrowser
' control. The usual order is SetHTML, then FadeIn, which raises opacity step by step and starts a
' 15 second timer when the cursor is not over the popup. When that timer fires, or the close
' button is pressed, FadeOut records the user's acknowledgement on the synchronization objects
' passed to SetHTML, clears that list and fades the form out to hidden. Moving the mouse in stops
' the timer and restores full opacity, and moving it out restarts the timer. CancelFadeIn and
' SynchList are shared between the fade-in and fade-out paths.
Imports System.Drawing.Imaging
Imports System.ComponentModel.TypeDescriptor
Imports Microsoft.Win32
Imports SydaRa.Core
Imports System.Timers


Public Class PopupForm
    Inherits System.Windows.Forms.Form

    Private Delegate Sub CloseDelegate()
    Private RegionPath As System.Drawing.Drawing2D.GraphicsPath
    Private BorderPen As Pen = New Pen(Color.Gray, 4)
    ''' <summary>
    ''' Elapsed is raised on the popup's own thread (SynchronizingObject), where the form may be
    ''' hidden.
    ''' </summary>
    Private WithEvents FadeOutTimer As New System.Timers.Timer(15000)
    Private SynchList As ArrayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        FadeOutTimer.SynchronizingObject = Me

        ' Double buffering with all-user painting keeps the custom gradient and border from
        ' flickering, and ResizeRedraw repaints them after every size change.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

    End Sub

    Private Sub PopupForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            Me.BtnClose.LoadGrayScaleImage()
            LblHeading.Text = Main.CurrentSkin.ShortName
            Me.SetPosition()
            ' Checked once the popup is in place, as FadeIn does.
            If Not Me.ClientRectangle.Contains(Me.PointToClient(Cursor.Position)) Then
                Me.FadeOutTimer.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region " ShowHTML "

    Private ReadOnly Property WebDoc() As mshtml.HTMLDocument
        Get
            Return CType(Me.WebBrowser.Document, mshtml.HTMLDocument)
        End Get
    End Property

    Private ReadOnly Property WebBody() As mshtml.HTMLBody
        Get
            Return CType(Me.WebDoc.body, mshtml.HTMLBody)
        End Get
    End Property

    ''' <summary>
    ''' The list is stored by reference, so FadeOut later updates and clears the caller's own
    ''' ArrayList.
    ''' </summary>
    Public Sub SetHTML(ByVal HTML As String, ByVal SynchList As ArrayList)

        '-- Save for the user has acknowledged the notification
        Me.SynchList = SynchList

        '-- Navigate to a blank page
        Dim bl As Object = System.Reflection.Missing.Value
        Me.WebBrowser.Navigate("about:blank", bl, bl, bl, bl)
        ChkOkay.Checked = False
        ChkOkay.Visible = False

        ' The acknowledgement checkbox is shown only when at least one synchronization has both
        ' notification flags set.
        If Not SynchList Is Nothing Then
            For Each synch As TorteTo.SynchronizeBase In SynchList
                If synch.OnlySendNotificationIfResultsExist AndAlso synch.ContinueToShowPopupUntilUserAcknowledges Then
                    ChkOkay.Visible = True
                    Exit For

                End If
            Next
        End If

        '-- Need to wait till the object is ready
        While Me.WebBody Is Nothing
            Application.DoEvents()
        End While

        '-- Set the settings
        CType(Me.WebBody, mshtml.DispHTMLBody).oncontextmenu = "return false"
        CType(Me.WebBody, mshtml.DispHTMLBody).style.backgroundColor = "white"
        CType(Me.WebBody, mshtml.DispHTMLBody).style.fontFamily = "Verdana,tahoma,arial"
        CType(Me.WebBody, mshtml.DispHTMLBody).style.fontSize = "11"
        CType(Me.WebDoc, mshtml.DispHTMLDocument).alinkColor = "blue"

        '-- Set the HTML
        CType(Me.WebBody, mshtml.DispHTMLBody).innerHTML = HTML

    End Sub
#End Region

#Region " FadeIn / FadeOut "
    Public Property MinOpacity As Double = 0
    Public Property MaxOpacity As Double = 1.0
    Dim CancelFadeIn As Boolean

    Private Delegate Sub SetOpacityDelegate(ByVal NewOpacity As Double)
    Private SetOpacityMarshaller As SetOpacityDelegate = AddressOf SetOpacity

    ''' <summary>
    ''' Refresh forces an immediate repaint because the fade loops sleep between steps instead of
    ''' returning to the message loop.
    ''' </summary>
    Private Sub SetOpacity(ByVal NewOpacity As Double)
        Me.Opacity = NewOpacity
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Runs synchronously: starting at 0.1, opacity rises by 0.1 every 20 ms, so it reaches full in
    ''' about ten steps, roughly 200 ms, before the timer check.
    ''' </summary>
    Public Sub FadeIn()

        '-- Reset
        CancelFadeIn = False
        Me.Opacity = 0.1
        Me.Show()

        '-- Do it
        FadeInThread()
        If Not Me.ClientRectangle.Contains(Me.PointToClient(Cursor.Position)) Then
            FadeOutTimer.Start()
        End If

    End Sub
    Private Sub FadeInThread()
        Try

            Dim CurrentOpacity As Double = Me.Opacity
            While CurrentOpacity <= Me.MaxOpacity And Not Me.IsDisposed And Not CancelFadeIn
                CurrentOpacity += 0.1
                Me.Invoke(SetOpacityMarshaller, New Object() {CurrentOpacity})
                System.Threading.Thread.Sleep(20)
            End While

        Catch
        End Try
    End Sub

    Private Sub OnFadeOutTimerElapsed(ByVal Obj As Object, ByVal E As ElapsedEventArgs) Handles FadeOutTimer.Elapsed
        Me.FadeOutTimer.Stop()
        Me.FadeOut()
    End Sub

    Public Sub FadeOut()
        ' CancelFadeIn is set below and reset only by FadeIn, so a second FadeOut, for example a
        ' close click after the timer has fired, does nothing.
        If CancelFadeIn Then Exit Sub

        '-- Set that the user has acknowledged the notification
        If Me.ChkOkay.Checked AndAlso (Not Me.SynchList Is Nothing) Then
            For Each synch As TorteTo.SynchronizeBase In Me.SynchList
                ' Each qualifying synchronization is marked and saved only once; ones already
                ' acknowledged are skipped.
                If synch.OnlySendNotificationIfResultsExist AndAlso synch.ContinueToShowPopupUntilUserAcknowledges AndAlso Not synch.UserHasAcknowledgedResult Then
                    synch.UserHasAcknowledgedResult = True
                    synch.SaveToDisk()
                End If
            Next
        End If

        If Not Me.SynchList Is Nothing Then
            Me.SynchList.Clear()
        End If

        CancelFadeIn = True
        Me.FadeOutThread()

    End Sub
    ''' <summary>
    ''' Starting from 1.0, opacity falls by 0.1 every 20 ms. Once it would reach MinOpacity the form
    ''' is hidden, not closed, so FadeIn can show it again.
    ''' </summary>
    Private Sub FadeOutThread()
        Try
            Dim CurrentOpacity As Double = Me.Opacity
            While CurrentOpacity >= Me.MinOpacity And Not Me.IsDisposed
                CurrentOpacity -= 0.1
                If CurrentOpacity <= Me.MinOpacity Then
                    Me.Hide()
                    Exit Sub
                Else
                    Me.Invoke(SetOpacityMarshaller, New Object() {CurrentOpacity})
                    System.Threading.Thread.Sleep(20)
                End If
            End While
        Catch
        End Try
    End Sub
#End Region

#Region " Set Position "
    ''' <summary>
    ''' A working area that starts past zero means the taskbar sits on that side, so the popup is
    ''' placed against it. Otherwise it goes to the far edge. Example: working area Left 0, Width
    ''' 1920, form width 300 gives Left = 1920 - 300 - 5 = 1615.
    ''' </summary>
    Public Sub SetPosition()
        Dim Padding As Integer = 5

        '-- Left
        Try
            Dim Left As Integer = SystemInformation.WorkingArea.Left
            If Left > 0 Then
                Me.Left = Left + Padding
            Else
                Me.Left = SystemInformation.WorkingArea.Width - Me.Width - Padding
            End If
            Dim Top As Integer = SystemInformation.WorkingArea.Top
            If Top > 0 Then
                Me.Top = Top + Padding
            Else
                Me.Top = SystemInformation.WorkingArea.Height - Me.Height - Padding
            End If
        Catch
        End Try

    End Sub
#End Region

#Region " Drawing "
    ''' <summary>
    ''' Four 30 by 30 quarter arcs at the corners, joined by CloseAllFigures, form a rectangle with
    ''' 15 pixel rounded corners. The Region clips the window to it, and Paint reuses the same path.
    ''' </summary>
    Private Sub DrawForm()
        Try
            Dim Radius As Integer = 15
            Dim ArcRectangleWidth As Integer = Radius * 2

            Me.RegionPath = New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding)

            ' top left arc  
            Me.RegionPath.AddArc(0, 0, ArcRectangleWidth, ArcRectangleWidth, 180, 90)

            ' top right arc  
            Me.RegionPath.AddArc((Me.Width - ArcRectangleWidth), 0, ArcRectangleWidth, ArcRectangleWidth, 270, 90)

            ' bottom right arc  
            Me.RegionPath.AddArc((Me.Width - ArcRectangleWidth), (Me.Height - ArcRectangleWidth), ArcRectangleWidth, ArcRectangleWidth, 0, 90)

            ' bottom left arc 
            Me.RegionPath.AddArc(0, (Me.Height - ArcRectangleWidth), ArcRectangleWidth, ArcRectangleWidth, 90, 90)

            Me.RegionPath.CloseAllFigures()

            Me.Region = New Region(Me.RegionPath)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The corner arcs depend on Width and Height, so the region is rebuilt whenever the size
    ''' changes.
    ''' </summary>
    Private Sub PopupForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Me.DrawForm()
    End Sub

    Private Sub PopupForm_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        Try
            ' RegionPath stays Nothing until the first Resize has built it, so painting is skipped
            ' until then.
            If Me.RegionPath IsNot Nothing Then
                Using LinearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.Gainsboro, Color.Gray, Drawing2D.LinearGradientMode.ForwardDiagonal)
                    e.Graphics.FillPath(LinearBrush, Me.RegionPath)
                End Using
                e.Graphics.DrawPath(Me.BorderPen, Me.RegionPath)
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

    Private Sub BtnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnClose.Click
        FadeOut()
    End Sub

    ''' <summary>
    ''' MouseLeave also fires when the cursor moves onto a child control such as the browser, so the
    ''' timer starts only if the cursor has truly left the client area.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        Try
            If Not Me.ClientRectangle.Contains(Me.PointToClient(Cursor.Position)) Then
                FadeOutTimer.Start()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        Try
            FadeOutTimer.Stop()
            ' Invoke marshals the change to the form's thread and lifts the popup back to full
            ' opacity while the mouse is over it.
            If Me.Opacity < Me.MaxOpacity Then Me.Invoke(SetOpacityMarshaller, New Object() {MaxOpacity})
        Catch ex As Exception
        End Try
    End Sub

End Class
