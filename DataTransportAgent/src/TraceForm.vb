' Provides a borderless, rounded notification form that is positioned in a corner of the desktop
' working area and painted with a gradient and outline. A rounded window region is rebuilt on
' every resize, and the paint handler fills and outlines that same path. FadeIn raises the opacity
' in steps between the MinOpacity and MaxOpacity bounds. FadeOut closes the form and sets a flag
' that stops a running fade-in.
Imports SydaRa.IO
Imports System.Threading
Imports System.Drawing.Drawing2D

Public Class TraceForm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Double buffering, together with doing all painting in WM_PAINT, keeps the custom
        ' gradient painting from flickering. ResizeRedraw repaints the whole form whenever its
        ' size changes.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub TraceForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BtnClose.LoadGrayScaleImage()
        SetPosition()
    End Sub

    Private RegionPath As GraphicsPath
    Private BorderPen As New Pen(System.Drawing.Color.Gray, 3)
    ''' <summary>
    ''' Shared by FadeIn and FadeOut: it stops the fade-in loop and also makes repeated FadeOut
    ''' calls do nothing.
    ''' </summary>
    Private CancelFadeIn As Boolean
    Private _MinOpacity As Double = 0
    Private _MaxOpacity As Double = 1

    Public Property MinOpacity() As Double
        Get
            Return Me._MinOpacity
        End Get
        Set(ByVal Value As Double)
            Me._MinOpacity = Value
        End Set
    End Property

    Public Property MaxOpacity() As Double
        Get
            Return Me._MaxOpacity
        End Get
        Set(ByVal Value As Double)
            Me._MaxOpacity = Value
        End Set
    End Property

    Private Delegate Sub CloseDelegate()

    ''' <summary>
    ''' Opacity changes go through Invoke with this delegate, so the form is updated on the thread
    ''' that owns it.
    ''' </summary>
    Private SetOpacityMarshaller As New SetOpacityDelegate(AddressOf SetOpacity)
    Private Delegate Sub SetOpacityDelegate(ByVal NewOpacity As Double)
    Private Sub SetOpacity(ByVal NewOpacity As Double)
        Me.Opacity = NewOpacity
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The loop runs on the caller's thread, so FadeIn returns only once the form is fully shown or
    ''' the fade has been cancelled. It takes about ten steps of 0.1 with 20 ms pauses, roughly a
    ''' quarter of a second.
    ''' </summary>
    Public Sub FadeIn()
        CancelFadeIn = False
        Me.Opacity = 0
        Me.Show()
        Me.FadeInThread()
    End Sub
    Private Sub FadeInThread()
        Try
            Dim TempOpacity As Double = Me.Opacity
            While TempOpacity <= Me.MaxOpacity And Not Me.IsDisposed And Not CancelFadeIn
                TempOpacity += 0.1
                Me.Invoke(Me.SetOpacityMarshaller, New Object() {TempOpacity})
                Thread.Sleep(20)
            End While
        Catch

        End Try
    End Sub

    Public Sub FadeOut()
        ' A second call, or a call after a fade-in was cancelled, returns immediately. FadeIn
        ' clears the flag again.
        If CancelFadeIn Then Exit Sub
        CancelFadeIn = True
        Close()
    End Sub
    ''' <summary>
    ''' Lowers the opacity by 0.1 every 50 ms and closes the form once it would reach MinOpacity.
    ''' With the defaults, a fully opaque form closes after ten steps.
    ''' </summary>
    Private Sub FadeOutThread()
        Try
            Dim TempOpacity As Double = Me.Opacity
            While TempOpacity >= Me.MinOpacity And Not Me.IsDisposed
                TempOpacity -= 0.1
                If TempOpacity <= Me.MinOpacity Then
                    Me.Close()
                    Exit Sub
                End If
                Me.Invoke(Me.SetOpacityMarshaller, New Object() {TempOpacity})
                Thread.Sleep(50)
            End While
        Catch

        End Try
    End Sub

    Private Sub SetPosition()
        Try
            Dim lLeft As Integer = System.Windows.Forms.SystemInformation.WorkingArea.Left
            ' A positive left edge means the taskbar sits on the left, so the form is placed
            ' against it. Otherwise the form is aligned to the right edge, for example at 1920 -
            ' 300 = 1620 for a 300-pixel-wide form. The top is chosen the same way.
            If lLeft > 0 Then
                Me.Left = lLeft
            Else
                Me.Left = System.Windows.Forms.SystemInformation.WorkingArea.Width - Me.Width
            End If

            Dim lTop As Integer = System.Windows.Forms.SystemInformation.WorkingArea.Top
            If lTop > 0 Then
                Me.Top = lTop
            Else
                Me.Top = System.Windows.Forms.SystemInformation.WorkingArea.Height - Me.Height

            End If
        Catch

        End Try
    End Sub

    Private Sub DrawForm()
        Try
            ' Each corner is a quarter arc inside a 30-pixel square, giving a 15-pixel radius.
            ' CloseAllFigures then joins the arcs with straight edges.
            Dim CornerSize As Integer = 15
            Dim CornerBox As Integer = CornerSize * 2
            If RegionPath IsNot Nothing Then RegionPath.Dispose()
            RegionPath = New GraphicsPath(FillMode.Winding)

            'Top left corner
            RegionPath.AddArc(0, 0, CornerBox, CornerBox, 180, 90)

            'Top right corner
            RegionPath.AddArc(Me.Width - CornerBox, 0, CornerBox, CornerBox, 270, 90)

            'Bottom right corner
            RegionPath.AddArc(Me.Width - CornerBox, Me.Height - CornerBox, CornerBox, CornerBox, 0, 90)

            'Bottom left corner
            RegionPath.AddArc(0, Me.Height - CornerBox, CornerBox, CornerBox, 90, 90)
            RegionPath.CloseAllFigures()
            ' The old region is disposed only after the new one is assigned, so the form never
            ' points at a disposed region.
            Dim OldRegion As Region = Me.Region
            Me.Region = New Region(RegionPath)
            If OldRegion IsNot Nothing Then OldRegion.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TraceForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DrawForm()
    End Sub

    Private Sub TraceForm_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            ' Nothing is painted until the first resize has built the path. After that the border
            ' pen outlines both TxtTrace2 and the rounded edge.
            If Not RegionPath Is Nothing Then
                Using GradientBrush As New LinearGradientBrush(Me.ClientRectangle, Color.White, Color.DimGray, LinearGradientMode.ForwardDiagonal)
                    e.Graphics.FillPath(GradientBrush, RegionPath)
                End Using
                e.Graphics.DrawRectangle(BorderPen, Me.TxtTrace2.Left, Me.TxtTrace2.Top, Me.TxtTrace2.Width, Me.TxtTrace2.Height)
                e.Graphics.DrawPath(BorderPen, RegionPath)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.FadeOut()
    End Sub

End Class
