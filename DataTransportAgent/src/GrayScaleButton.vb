' A flat button that shows a grayed copy of its image until the mouse is over it or it is
' selected, and then shows the original colours. LoadGrayScaleImage has to be called after Image
' is set. It keeps the colour image in OnImage and puts the gray copy in Image, and the mouse
' enter and leave handlers swap between the two. OnPaint draws the background, the image centred
' at the top, and any text in a 20-pixel band at the bottom.
Option Strict On
Option Explicit On
Option Compare Binary
Public Class GrayScaleButton
    Inherits System.Windows.Forms.Button
    Private OnImage As Image
    Private OffImage As Image
    ''' <summary>
    ''' Reused on every paint; its colour is refreshed from ForeColor before text is drawn.
    ''' </summary>
    Private TextBrush As New SolidBrush(MyBase.ForeColor)
    Public Property IsSelected() As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal Value As Boolean)
            _IsSelected = Value
            ' Repaints at once, so selection shows the colour image without waiting for the mouse
            ' to move.
            Refresh()
        End Set
    End Property
    Private _IsSelected As Boolean = False
    Public Property Border() As Boolean
        Get
            Return _Border
        End Get
        Set(ByVal Value As Boolean)
            _Border = Value
        End Set
    End Property
    Private _Border As Boolean = False

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        Me.Size = New Size(20, 20)
        Me.Text = ""
        MyBase.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    End Sub 'New

    Private Sub Me_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Try
            MyBase.Image = OnImage
            MyBase.Refresh()
        Catch
            'Won't crash the app - not essential
        End Try
    End Sub
    Public Sub LoadGrayScaleImage()
        ' A second call after the gray copy is already in Image would make the gray image both
        ' OnImage and OffImage, and the colour image would be lost.
        OnImage = MyBase.Image
        If MyBase.Image Is Nothing Then
            OffImage = Nothing
        Else
            OffImage = CreateGrayScale(MyBase.Image)
        End If
        MyBase.Image = OffImage
    End Sub
    Private Sub Me_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
        Try
            MyBase.Image = OffImage
            MyBase.Refresh()
        Catch
            'Won't crash the app - not essential
        End Try
    End Sub
    Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
        'Draw the background color so that we can be a transparent parent
        Try
            If Not MyBase.ClientRectangle.IsEmpty Then
                Try
                    Dim BackBrush As New SolidBrush(MyBase.BackColor)
                    pevent.Graphics.FillRectangle(BackBrush, MyBase.ClientRectangle)
                    BackBrush.Dispose()
                Catch
                End Try
            End If
            If IsSelected Then
                If Not Me.OnImage Is Nothing Then
                    ' Centres the image horizontally and keeps its top edge at 0: a 20-pixel-wide
                    ' button with a 16-pixel image gives (20 - 16) / 2 = 2.
                    Dim PosX As Integer = SydaRa.Conversion.ToInteger((MyBase.Width - Me.OnImage.Width) / 2)
                    pevent.Graphics.DrawImage(OnImage, New PointF(PosX, 0))
                End If
            Else
                If Not MyBase.Image Is Nothing Then
                    Dim PosX As Integer = SydaRa.Conversion.ToInteger((MyBase.Width - MyBase.Image.Width) / 2)
                    pevent.Graphics.DrawImage(MyBase.Image, New PointF(PosX, 0))
                End If
            End If
            If Text <> "" Then
                Dim rect As New RectangleF(0, MyBase.Height - 20, MyBase.Width, 20)
                Dim strFormat As New StringFormat()
                strFormat.Alignment = StringAlignment.Center
                TextBrush.Color = MyBase.ForeColor
                pevent.Graphics.DrawString(Me.Text, MyBase.Font, TextBrush, rect, strFormat)
                strFormat.Dispose()
            End If
        Catch
        End Try
    End Sub

    Private Function CreateGrayScale(ByVal Img As Image) As Image
        If Img Is Nothing Then
            Return Nothing
        Else
            ' Works on a new Bitmap copy, so the source image stays in colour for OnImage.
            Dim bm As New Bitmap(Img)
            Dim x, y, gs, A As Integer
            Dim Clr As Color
            For y = 0 To bm.Height - 1
                For x = 0 To bm.Width - 1
                    Clr = bm.GetPixel(x, y)
                    A = Clr.A
                    'Luminosity
                    gs = CInt((Clr.R * 0.333) + (Clr.G * 0.333) + (Clr.B * 0.333))
                    bm.SetPixel(x, y, Color.FromArgb(A, gs, gs, gs))
                Next
            Next
            Return bm
        End If
    End Function
End Class
