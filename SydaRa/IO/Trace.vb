Namespace SydaRa.IO
    ''' <summary>
    ''' Trace output by category ("error", "info", or none), written through System.Diagnostics.Trace
    ''' so that every listener gets it: HTMLTraceListener (a log file), TraceTypeListener (collects one
    ''' category, such as the errors) and TraceTextBox (shows it on screen).
    ''' </summary>
    Partial Public Class Trace

        Public Shared Sub WriteLine(Message As String)
            System.Diagnostics.Trace.WriteLine(Message)
        End Sub

        Public Shared Sub WriteLine(Message As String, Category As String)
            System.Diagnostics.Trace.WriteLine(Message, Category)
        End Sub

        ''' <summary>
        ''' Collects the writes of one category (compared without case) as ErrorLogItems and raises
        ''' ErrorFound for each. Writes without that category are ignored.
        ''' </summary>
        Public Class TraceTypeListener
            Inherits System.Diagnostics.TraceListener

            Public Event ErrorFound(HasError As Boolean)

            Private ReadOnly Category As String
            Private ReadOnly _Errors As New ArrayList

            Public Class ErrorLogItem
                Public WhenOccurred As Date
                Public Message As String
                Public NotificationSent As Boolean
            End Class

            Public Sub New(Category As String)
                Me.Category = Category
            End Sub

            ''' <summary>The collected ErrorLogItems, oldest first.</summary>
            Public ReadOnly Property Errors() As ArrayList
                Get
                    Return _Errors
                End Get
            End Property

            Public ReadOnly Property HasError() As Boolean
                Get
                    Return _Errors.Count > 0
                End Get
            End Property

            Public Overrides Sub Write(Message As String)
            End Sub

            Public Overrides Sub WriteLine(Message As String)
            End Sub

            Public Overrides Sub Write(Message As String, Category As String)
                WriteLine(Message, Category)
            End Sub

            Public Overrides Sub WriteLine(Message As String, Category As String)
                If Not String.Equals(Category, Me.Category, StringComparison.OrdinalIgnoreCase) Then Exit Sub
                SyncLock _Errors
                    _Errors.Add(New ErrorLogItem With {.WhenOccurred = Date.Now, .Message = Message})
                End SyncLock
                RaiseEvent ErrorFound(True)
            End Sub
        End Class

    End Class
End Namespace
