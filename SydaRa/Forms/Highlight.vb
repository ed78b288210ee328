Imports System.Drawing.Drawing2D

Namespace SydaRa.Forms
    ''' <summary>
    ''' A callout on a form that points at one of its controls with a short message. A form shows one
    ''' callout at a time. It closes when it or the control is clicked, and, with AutoHide, by itself
    ''' after a few seconds.
    ''' </summary>
    Public Class Highlight

        ''' <summary>
        ''' Below, BelowRight and HighlightTopMiddle put the pointer on the callout's top edge,
        ''' while LeftOf and Right put it on the side that faces the target. HighlightTopMiddle puts
        ''' the callout's top at the target's top, centred across it.
        ''' </summary>
        Public Enum HighlightAlign
            Below
            BelowRight
            LeftOf
            Right
            HighlightTopMiddle
        End Enum

        ''' <summary>
        ''' A Nothing Form falls back to the target's own form, and a target on no form shows
        ''' nothing. Only the form's direct controls are searched for an earlier callout. The loop
        ''' exits right after the Dispose because disposing a control takes it out of Form.Controls,
        ''' which is the collection being enumerated.
        ''' </summary>
        Public Shared Sub ShowHighlight(Form As Form, Target As Control, Align As HighlightAlign, Message As String, AutoHide As Boolean)
            If Form Is Nothing Then Form = Target.FindForm()
            If Form Is Nothing Then Exit Sub
            For Each C As Control In Form.Controls
                If TypeOf C Is Callout Then
                    C.Dispose()
                    Exit For
                End If
            Next
            Dim Box As New Callout(Message, Align, Form.Font)
            ' The target's corner goes through screen coordinates into the form's client
            ' coordinates, so a target nested in panels is still found, since the callout is added
            ' to the form itself.
            Dim TargetArea As New Rectangle(Form.PointToClient(Target.PointToScreen(Point.Empty)), Target.Size)
            ' Place runs before the callout is added, so its Shape exists before the first paint.
            Box.Place(TargetArea, Form.ClientSize)
            Box.Watch(Target, AutoHide)
            Form.Controls.Add(Box)
            ' BringToFront lifts the callout above the form's other controls, which would
            ' otherwise cover it.
            Box.BringToFront()
        End Sub

        Private Class Callout
            Inherits Control

            ''' <summary>
            ''' Pointer is the pointer's depth and half the width of its base, in pixels, and Pad is
            ''' the margin around the text.
            ''' </summary>
            Private Const Pointer As Integer = 10
            Private Const Pad As Integer = 8
            Private Const MaxTextWidth As Integer = 260
            Private ReadOnly Align As HighlightAlign
            Private TextArea As Rectangle
            Private Shape As GraphicsPath
            Private Target As Control
            Private WithEvents HideTimer As Timer

            Public Sub New(Message As String, Align As HighlightAlign, Font As Font)
                Me.Align = Align
                Me.Text = Message
                Me.Font = Font
                Me.BackColor = SystemColors.Info
                Me.ForeColor = SystemColors.InfoText
                Me.Cursor = Cursors.Hand
                Me.SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            End Sub

            ''' <summary>
            ''' Sizes the callout to its text and puts it beside the target (in form client
            ''' coordinates), kept inside the form. The pointer sits on the side that faces the target.
            ''' </summary>
            Public Sub Place(T As Rectangle, FormSize As Size)
                ' The text wraps at 260 pixels. For example, text measuring 200 by 30 gives a body
                ' of 216 by 46, which grows to 216 by 56 with a pointer on top.
                Dim TextSize As Size = TextRenderer.MeasureText(Me.Text, Me.Font, New Size(MaxTextWidth, 0), TextFormatFlags.WordBreak)
                Dim Body As New Size(TextSize.Width + Pad * 2, TextSize.Height + Pad * 2)
                Dim Vertical As Boolean = Align <> HighlightAlign.LeftOf AndAlso Align <> HighlightAlign.Right
                ' The pointer adds to the height when it is on the top edge and to the width when
                ' it is on a side.
                Me.Size = If(Vertical, New Size(Body.Width, Body.Height + Pointer), New Size(Body.Width + Pointer, Body.Height))
                Dim Loc As Point
                Select Case Align
                    Case HighlightAlign.Below
                        Loc = New Point(T.Left, T.Bottom)
                    Case HighlightAlign.BelowRight
                        Loc = New Point(T.Right - Me.Width, T.Bottom)
                    Case HighlightAlign.HighlightTopMiddle
                        Loc = New Point(T.Left + (T.Width - Me.Width) \ 2, T.Top)
                    Case HighlightAlign.LeftOf
                        Loc = New Point(T.Left - Me.Width, T.Top + (T.Height - Me.Height) \ 2)
                    Case Else
                        Loc = New Point(T.Right, T.Top + (T.Height - Me.Height) \ 2)
                End Select
                ' Min is taken before Max, so a callout wider than the form keeps its left edge at
                ' 0. With a form 300 wide, a callout 216 wide and X 250, the result is Min(250,
                ' 84) = 84.
                Loc.X = Math.Max(0, Math.Min(Loc.X, FormSize.Width - Me.Width))
                Loc.Y = Math.Max(0, Math.Min(Loc.Y, FormSize.Height - Me.Height))
                Me.Location = Loc

                ' The outline is one polygon: the body with the pointer on the side that faces the
                ' target, aimed at the middle of that side as far as the body allows.
                Dim W As Integer = Me.Width - 1, H As Integer = Me.Height - 1, Tip As Integer
                Dim Outline As Point()
                Select Case Align
                    Case HighlightAlign.Right
                        ' Tip is the y of the pointer's point inside the callout, aimed at the
                        ' target's vertical middle. It is clamped to Pointer..H-Pointer so the
                        ' pointer's base, Tip±Pointer, stays on the body's edge: a middle 5 pixels
                        ' above the callout gives -5, which becomes 10.
                        Tip = Math.Max(Pointer, Math.Min(H - Pointer, T.Top + T.Height \ 2 - Loc.Y))
                        TextArea = New Rectangle(Pointer + Pad, Pad, TextSize.Width, TextSize.Height)
                        Outline = {New Point(Pointer, 0), New Point(W, 0), New Point(W, H), New Point(Pointer, H), New Point(Pointer, Tip + Pointer), New Point(0, Tip), New Point(Pointer, Tip - Pointer)}
                    Case HighlightAlign.LeftOf
                        Tip = Math.Max(Pointer, Math.Min(H - Pointer, T.Top + T.Height \ 2 - Loc.Y))
                        TextArea = New Rectangle(Pad, Pad, TextSize.Width, TextSize.Height)
                        ' The body ends Pointer pixels short of the right edge, and the pointer
                        ' reaches from there to x = W.
                        Dim BodyRight As Integer = W - Pointer
                        Outline = {New Point(0, 0), New Point(BodyRight, 0), New Point(BodyRight, Tip - Pointer), New Point(W, Tip), New Point(BodyRight, Tip + Pointer), New Point(BodyRight, H), New Point(0, H)}
                    Case Else
                        ' The pointer aims at most 24 pixels in from the target's left edge, or
                        ' from its right edge for BelowRight, so it stays near that end on a wide
                        ' target. For example, with T.Left 100, width 200 and Loc.X 100, Aim is
                        ' 124 and Tip is 24.
                        Dim Aim As Integer = T.Left + Math.Min(T.Width \ 2, 24)
                        If Align = HighlightAlign.BelowRight Then Aim = T.Right - Math.Min(T.Width \ 2, 24)
                        If Align = HighlightAlign.HighlightTopMiddle Then Aim = T.Left + T.Width \ 2
                        ' The extra 2 pixels keep the pointer's base off the body's corners.
                        Tip = Math.Max(Pointer + 2, Math.Min(W - Pointer - 2, Aim - Loc.X))
                        TextArea = New Rectangle(Pad, Pointer + Pad, TextSize.Width, TextSize.Height)
                        Outline = {New Point(0, Pointer), New Point(Tip - Pointer, Pointer), New Point(Tip, 0), New Point(Tip + Pointer, Pointer), New Point(W, Pointer), New Point(W, H), New Point(0, H)}
                End Select
                Shape = New GraphicsPath
                Shape.AddPolygon(Outline)
                ' The region takes in the outline's own pixels too, so that the border is drawn.
                Dim Area As New Region(Shape)
                ' The widening is done on a clone, so Shape stays the plain polygon that OnPaint
                ' fills and outlines.
                Using Edge As GraphicsPath = CType(Shape.Clone(), GraphicsPath), P As New Pen(Color.Black, 2)
                    Edge.Widen(P)
                    Area.Union(Edge)
                End Using
                Me.Region = Area
            End Sub

            Public Sub Watch(Target As Control, AutoHide As Boolean)
                Me.Target = Target
                ' This handler is removed again in Dispose, so a target that outlives the callout
                ' no longer calls into it.
                AddHandler Target.Click, AddressOf CloseCallout
                If AutoHide Then
                    ' An interval of 8000 ms means the callout closes itself after about eight
                    ' seconds.
                    HideTimer = New Timer With {.Interval = 8000}
                    HideTimer.Start()
                End If
            End Sub

            ''' <summary>
            ''' One handler closes the callout for its own click, the target's click and the timer's
            ''' tick. Dispose also takes it off the form.
            ''' </summary>
            Private Sub CloseCallout(sender As Object, e As EventArgs) Handles Me.Click, HideTimer.Tick
                Me.Dispose()
            End Sub

            Protected Overrides Sub OnPaint(e As PaintEventArgs)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                Using B As New SolidBrush(Me.BackColor)
                    e.Graphics.FillPath(B, Shape)
                End Using
                Using P As New Pen(Color.DimGray, 2)
                    e.Graphics.DrawPath(P, Shape)
                End Using
                ' The text is drawn with the same WordBreak flag and within the size that Place
                ' measured, so it wraps the same way it was sized.
                TextRenderer.DrawText(e.Graphics, Me.Text, Me.Font, TextArea, Me.ForeColor, TextFormatFlags.WordBreak)
            End Sub

            ''' <summary>
            ''' The handler, the timer and Shape belong to this callout and are released here.
            ''' </summary>
            Protected Overrides Sub Dispose(disposing As Boolean)
                If disposing Then
                    If Target IsNot Nothing Then
                        RemoveHandler Target.Click, AddressOf CloseCallout
                        Target = Nothing
                    End If
                    If HideTimer IsNot Nothing Then HideTimer.Dispose()
                    If Shape IsNot Nothing Then Shape.Dispose()
                End If
                MyBase.Dispose(disposing)
            End Sub
        End Class

    End Class
End Namespace
