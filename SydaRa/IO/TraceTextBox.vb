Namespace SydaRa.IO
    Partial Public Class Trace

        ''' <summary>
        ''' A RichTextBox that shows the trace output while its window exists: each line in the colour
        ''' of its category ("error" ColorError, "info" ColorInfo, any other ColorGeneral). Lines traced
        ''' on other threads are handed to the box's own thread.
        ''' </summary>
        Public Class TraceTextBox
            Inherits RichTextBox

            Private _ColorError As Color = Color.Red
            Private _ColorGeneral As Color = Color.Black
            Private _ColorInfo As Color = Color.MediumBlue
            ''' <summary>
            ''' A listener exists only while the window does: it is added in OnHandleCreated and
            ''' removed in OnHandleDestroyed, and lines traced outside that time are not shown.
            ''' </summary>
            Private Listener As BoxListener
            ''' <summary>
            ''' The delegate is built once and reused by every BeginInvoke. It points at the
            ''' two-argument AppendText overload.
            ''' </summary>
            Private ReadOnly AppendMarshaller As New Action(Of String, String)(AddressOf AppendText)

            Public Property ColorError() As Color
                Get
                    Return _ColorError
                End Get
                Set(Value As Color)
                    _ColorError = Value
                End Set
            End Property

            Public Property ColorGeneral() As Color
                Get
                    Return _ColorGeneral
                End Get
                Set(Value As Color)
                    _ColorGeneral = Value
                End Set
            End Property

            Public Property ColorInfo() As Color
                Get
                    Return _ColorInfo
                End Get
                Set(Value As Color)
                    _ColorInfo = Value
                End Set
            End Property

            Protected Overrides Sub OnHandleCreated(e As EventArgs)
                MyBase.OnHandleCreated(e)
                ' The check keeps the box registered at most once. A handle made again after
                ' OnHandleDestroyed registers a fresh listener.
                If Listener Is Nothing Then
                    Listener = New BoxListener(Me)
                    System.Diagnostics.Trace.Listeners.Add(Listener)
                End If
            End Sub

            Protected Overrides Sub OnHandleDestroyed(e As EventArgs)
                If Listener IsNot Nothing Then
                    ' Removing the listener before the base call stops any further lines from
                    ' reaching a box without a window.
                    System.Diagnostics.Trace.Listeners.Remove(Listener)
                    Listener = Nothing
                End If
                MyBase.OnHandleDestroyed(e)
            End Sub

            Private Sub Receive(Text As String, Category As String)
                If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub
                ' BeginInvoke queues the line and returns at once, so the tracing thread never
                ' waits on the box's thread.
                If Me.InvokeRequired Then
                    Try
                        Me.BeginInvoke(AppendMarshaller, Text, Category)
                    Catch ex As InvalidOperationException
                        ' The window went away meanwhile: the line is not shown, and the writer goes on.
                    End Try
                Else
                    AppendText(Text, Category)
                End If
            End Sub

            Private Overloads Sub AppendText(Text As String, Category As String)
                ' The box may have been disposed between the BeginInvoke and this queued call.
                If Me.IsDisposed Then Exit Sub
                Dim Colour As Color = _ColorGeneral
                ' The category is compared without case, so "Error" gets ColorError and an empty
                ' category gets ColorGeneral.
                If String.Equals(Category, "error", StringComparison.OrdinalIgnoreCase) Then Colour = _ColorError
                If String.Equals(Category, "info", StringComparison.OrdinalIgnoreCase) Then Colour = _ColorInfo
                ' An empty selection at the end makes SelectedText insert there in the chosen
                ' colour. The caret is then moved past the new text and scrolled to, so the newest
                ' line stays in view, and any selection the user had is lost.
                Me.SelectionStart = Me.TextLength
                Me.SelectionLength = 0
                Me.SelectionColor = Colour
                Me.SelectedText = Text
                Me.SelectionStart = Me.TextLength
                Me.ScrollToCaret()
            End Sub

            Private Class BoxListener
                Inherits System.Diagnostics.TraceListener

                Private ReadOnly Box As TraceTextBox

                Public Sub New(Box As TraceTextBox)
                    Me.Box = Box
                End Sub

                Public Overrides Sub Write(Message As String)
                    Box.Receive(Message, "")
                End Sub

                Public Overrides Sub WriteLine(Message As String)
                    ' The WriteLine overloads add a vbLf, so the next line starts on a new line,
                    ' while the Write overloads pass the text as it is.
                    Box.Receive(Message & vbLf, "")
                End Sub

                Public Overrides Sub Write(Message As String, Category As String)
                    Box.Receive(Message, Category)
                End Sub

                Public Overrides Sub WriteLine(Message As String, Category As String)
                    Box.Receive(Message & vbLf, Category)
                End Sub
            End Class
        End Class

    End Class
End Namespace
