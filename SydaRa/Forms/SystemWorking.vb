Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace SydaRa.Forms
    ''' <summary>
    ''' A busy indicator: a ring of dots that turns while working, beside a line of text. Text is the
    ''' current step; while it is empty, Description is shown.
    ''' </summary>
    Public Class SystemWorking
        Inherits UserControl

        ''' <summary>
        ''' Step_ is the index of the leading dot and always stays in 0..DotCount-1.
        ''' </summary>
        Private Const DotCount As Integer = 8
        ''' <summary>
        ''' At 100 ms a step, the eight dots make a full turn every 0.8 seconds.
        ''' </summary>
        Private WithEvents SpinTimer As New Timer With {.Interval = 100}
        Private Step_ As Integer = 0
        Private _Description As String = ""

        Public Sub New()
            ' SupportsTransparentBackColor lets BackColor be set to Transparent.
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(Value As String)
                _Description = Value
                Me.Invalidate()
            End Set
        End Property

        <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(Value As String)
                MyBase.Text = Value
                Me.Invalidate()
            End Set
        End Property

        Public Sub StartWorking()
            ' Setting Step_ to 0 makes each run start from the same dot.
            Step_ = 0
            SpinTimer.Start()
            Me.Invalidate()
        End Sub

        Public Sub StopWorking()
            ' Once the timer is stopped, OnPaint draws every dot at alpha 60, giving a dimmed
            ' ring.
            SpinTimer.Stop()
            Me.Invalidate()
        End Sub

        Private Sub SpinTimer_Tick(sender As Object, e As EventArgs) Handles SpinTimer.Tick
            Step_ = (Step_ + 1) Mod DotCount
            Me.Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim G As Graphics = e.Graphics
            G.SmoothingMode = SmoothingMode.AntiAlias
            ' The ring's diameter is the client height minus 4, with a floor of 8, and each dot is
            ' a fifth of that, with a floor of 2. A height of 24 gives Size 20, Dot 4 and a centre
            ' at (12, 12).
            Dim Size As Integer = Math.Max(8, Me.ClientSize.Height - 4)
            Dim Centre As New PointF(2 + Size / 2.0F, Me.ClientSize.Height / 2.0F)
            Dim Dot As Single = Math.Max(2.0F, Size / 5.0F)
            For I As Integer = 0 To DotCount - 1
                ' The dot at Step_ is the darkest, the ones behind it fade out.
                Dim Age As Integer = (Step_ - I + DotCount) Mod DotCount
                ' Alpha falls from 255 at Age 0 to 255 - 7*200\8 = 80 at Age 7.
                Dim Alpha As Integer = If(SpinTimer.Enabled, 255 - Age * 200 \ DotCount, 60)
                Dim Angle As Double = 2 * Math.PI * I / DotCount
                ' The radius (Size-Dot)/2 keeps whole dots inside the ring, and subtracting Dot/2
                ' turns each dot's centre into the corner of its ellipse.
                Dim X As Single = Centre.X + CSng(Math.Cos(Angle) * (Size - Dot) / 2) - Dot / 2
                Dim Y As Single = Centre.Y + CSng(Math.Sin(Angle) * (Size - Dot) / 2) - Dot / 2
                Using B As New SolidBrush(Color.FromArgb(Alpha, Me.ForeColor))
                    G.FillEllipse(B, X, Y, Dot, Dot)
                End Using
            Next
            ' A non-empty Text wins over Description.
            Dim Caption As String = If(MyBase.Text <> "", MyBase.Text, _Description)
            ' The text starts 6 pixels after the ring, and its width never goes below 0.
            Dim TextArea As New Rectangle(Size + 6, 0, Math.Max(0, Me.ClientSize.Width - Size - 6), Me.ClientSize.Height)
            TextRenderer.DrawText(G, Caption, Me.Font, TextArea, Me.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then SpinTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
