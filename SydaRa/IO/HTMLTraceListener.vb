Namespace SydaRa.IO
    Partial Public Class Trace

        ''' <summary>
        ''' Appends each trace line to an HTML log file, one &lt;div&gt; a line, with its time and its category
        ''' as the class (errors red, info blue). A new file gets the page head; a non-empty Title is
        ''' written as a heading when the listener is made. When the file grows past MaxSize kilobytes,
        ''' the oldest lines are dropped down to half of that.
        ''' </summary>
        Public Class HTMLTraceListener
            Inherits System.Diagnostics.TraceListener

            Private Shared ReadOnly FileLock As New Object
            Private Const BodyTag As String = "<body>"
            Private ReadOnly File As String
            Private ReadOnly MaxSize As Integer
            Private ReadOnly Title As String

            Public Sub New(File As String, MaxSize As Integer, Title As String)
                Me.File = System.IO.Path.GetFullPath(File)
                Me.MaxSize = MaxSize
                Me.Title = Title
                If Title <> "" Then Append("<h3>" & Encode(Title) & "</h3>")
            End Sub

            Public Overrides ReadOnly Property IsThreadSafe() As Boolean
                Get
                    Return True
                End Get
            End Property

            Public Overrides Sub Write(Message As String)
                WriteLine(Message, "")
            End Sub

            Public Overrides Sub WriteLine(Message As String)
                WriteLine(Message, "")
            End Sub

            Public Overrides Sub Write(Message As String, Category As String)
                WriteLine(Message, Category)
            End Sub

            Public Overrides Sub WriteLine(Message As String, Category As String)
                If Message = "" Then
                    Append("<br>")
                Else
                    Append("<div class=""" & Encode(Category) & """><span>" & Date.Now.ToString("d MMM HH:mm:ss") & "</span> " & Encode(Message) & "</div>")
                End If
            End Sub

            Private Shared Function Encode(Text As String) As String
                Return System.Net.WebUtility.HtmlEncode(If(Text, "")).Replace(vbCrLf, "<br>").Replace(vbLf, "<br>").Replace(vbCr, "<br>")
            End Function

            Private Sub Append(Line As String)
                SyncLock FileLock
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(File))
                    Dim Head As String = ""
                    If Not System.IO.File.Exists(File) OrElse New System.IO.FileInfo(File).Length = 0 Then
                        Head = "<html><head><meta charset=""utf-8""><title>" & Encode(If(Title <> "", Title, System.IO.Path.GetFileNameWithoutExtension(File))) & "</title>" & vbCrLf &
                               "<style>body{font-family:tahoma,arial;font-size:9pt} span{color:gray} .error{color:red} .info{color:mediumblue}</style></head>" & vbCrLf &
                               BodyTag & vbCrLf
                    End If
                    Try
                        System.IO.File.AppendAllText(File, Head & Line & vbCrLf, System.Text.Encoding.UTF8)
                        If MaxSize > 0 AndAlso New System.IO.FileInfo(File).Length > MaxSize * 1024L Then Trim()
                    Catch ex As System.IO.IOException
                        ' A log file that another program holds loses this line; the traced work goes on.
                    End Try
                End SyncLock
            End Sub

            ''' <summary>Keeps the page head and the newest lines that fit in half of MaxSize.</summary>
            Private Sub Trim()
                Dim Lines As String() = System.IO.File.ReadAllLines(File, System.Text.Encoding.UTF8)
                Dim BodyAt As Integer = Array.IndexOf(Lines, BodyTag)
                Dim Budget As Long = MaxSize * 512L
                Dim First As Integer = Lines.Length
                While First - 1 > BodyAt AndAlso Budget - (Lines(First - 1).Length + 2) >= 0
                    First -= 1
                    Budget -= Lines(First).Length + 2
                End While
                Dim Kept As New List(Of String)(Lines.Take(BodyAt + 1))
                Kept.AddRange(Lines.Skip(First))
                System.IO.File.WriteAllLines(File, Kept, System.Text.Encoding.UTF8)
            End Sub
        End Class

    End Class
End Namespace
