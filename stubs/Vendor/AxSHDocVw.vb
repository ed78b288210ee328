' Stand-in for the Internet Explorer browser control (the ActiveX wrapper AxSHDocVw.AxWebBrowser and
' the mshtml document types), which no package registry serves and which cannot run under Mono.
' It is a plain read-only text box that shows the HTML given to the document body, or the page
' it opens, as text, with only the members that AboutForm, PopupForm and SettingsForm (its
' Activity Log, in place of the Windows Forms WebBrowser) use. It renders no HTML layout.
Imports System.Text.RegularExpressions

Namespace AxSHDocVw

    Public Class AxWebBrowser
        Inherits System.Windows.Forms.TextBox
        Implements System.ComponentModel.ISupportInitialize

        Private _Document As mshtml.HTMLDocument
        Private _DocumentText As String = ""

        Public Sub New()
            [ReadOnly] = True
            Multiline = True
            WordWrap = True
            ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        End Sub

        ''' <summary>The document shown, or Nothing before the first Navigate.</summary>
        Public ReadOnly Property Document() As Object
            Get
                Return _Document
            End Get
        End Property

        ''' <summary>The saved state of the ActiveX control from the form's resources. Nothing here uses it.</summary>
        Public Property OcxState As System.Windows.Forms.AxHost.State

        ''' <summary>Kept only: nothing can be dropped on the text box.</summary>
        Public Property AllowWebBrowserDrop As Boolean

        ''' <summary>Opens a page on disk: its HTML becomes DocumentText, shown as text.</summary>
        Public WriteOnly Property Url() As Uri
            Set(ByVal Value As Uri)
                ' The page may still be open for writing, as a log is.
                Using Reader As New IO.StreamReader(New IO.FileStream(Value.LocalPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite Or IO.FileShare.Delete))
                    _DocumentText = Reader.ReadToEnd
                End Using
                Text = ToPlainText(_DocumentText)
            End Set
        End Property

        ''' <summary>The HTML of the page opened by Url.</summary>
        Public ReadOnly Property DocumentText() As String
            Get
                Return _DocumentText
            End Get
        End Property

        ''' <summary>
        ''' Opens a page. Only "about:blank" is served: it gives a new empty document, whose body
        ''' the callers then fill.
        ''' </summary>
        Public Sub Navigate(ByVal URL As String, ByRef Flags As Object, ByRef TargetFrameName As Object, ByRef PostData As Object, ByRef Headers As Object)
            If Not String.Equals(URL, "about:blank", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("This browser stand-in only opens about:blank")
            End If
            _Document = New mshtml.HTMLDocument(Me)
            Text = ""
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>Shows the body's HTML as text and applies its style.</summary>
        Friend Sub ShowBody(ByVal Body As mshtml.DispHTMLBody)
            Text = ToPlainText(Body.innerHTML)
            Dim Style As mshtml.HTMLStyle = Body.style
            If Style.backgroundColor <> "" Then BackColor = System.Drawing.ColorTranslator.FromHtml(Style.backgroundColor)
            If Style.fontFamily <> "" OrElse Style.fontSize <> "" Then
                Dim Family As String = Font.FontFamily.Name
                For Each Name As String In Style.fontFamily.Split(","c)
                    If Array.Exists(System.Drawing.FontFamily.Families, Function(F) String.Equals(F.Name, Name.Trim, StringComparison.OrdinalIgnoreCase)) Then Family = Name.Trim : Exit For
                Next
                Dim Pixels As Single
                If Not Single.TryParse(Style.fontSize.Replace("px", ""), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Pixels) Then Pixels = Font.Size * 96 / 72
                Font = New System.Drawing.Font(Family, Pixels, System.Drawing.GraphicsUnit.Pixel)
            End If
            If Body.oncontextmenu = "return false" Then ContextMenu = New System.Windows.Forms.ContextMenu
        End Sub

        ''' <summary>
        ''' HTML as text: runs of white space become one space, the head, styles and scripts are
        ''' left out, line and block tags begin a new line, list items get a bullet, other tags
        ''' are dropped and entities decoded.
        ''' </summary>
        Friend Shared Function ToPlainText(ByVal HTML As String) As String
            Dim T As String = Regex.Replace(If(HTML, ""), "\s+", " ")
            T = Regex.Replace(T, "<(head|style|script)\b.*?</\1\s*>", "", RegexOptions.IgnoreCase)
            T = Regex.Replace(T, "<li\b[^>]*>", vbLf & ChrW(&H2022) & " ", RegexOptions.IgnoreCase)
            T = Regex.Replace(T, "<(br|hr|p|div|tr|h[1-6]|ul|ol|table)\b[^>]*>|</(p|div|tr|h[1-6]|ul|ol|li|table)\s*>", vbLf, RegexOptions.IgnoreCase)
            T = Regex.Replace(T, "<[^>]*>", "")
            T = System.Net.WebUtility.HtmlDecode(T)
            Dim Lines As New List(Of String)
            For Each Line As String In T.Split(ChrW(10))
                Line = Line.Trim
                If Line <> "" OrElse (Lines.Count > 0 AndAlso Lines(Lines.Count - 1) <> "") Then Lines.Add(Line)
            Next
            Return String.Join(vbCrLf, Lines).TrimEnd
        End Function
    End Class

End Namespace

Namespace mshtml

    ''' <summary>The document of the browser stand-in: its body and link colour.</summary>
    Public Class DispHTMLDocument
        Private ReadOnly _body As HTMLBody

        Friend Sub New(ByVal Browser As AxSHDocVw.AxWebBrowser)
            _body = New HTMLBody(Browser)
        End Sub

        Public ReadOnly Property body() As Object
            Get
                Return _body
            End Get
        End Property

        ''' <summary>Kept only: the text box shows no links.</summary>
        Public Property alinkColor As Object
    End Class

    Public Class HTMLDocument
        Inherits DispHTMLDocument

        Friend Sub New(ByVal Browser As AxSHDocVw.AxWebBrowser)
            MyBase.New(Browser)
        End Sub
    End Class

    ''' <summary>The document body: setting its HTML or style shows it in the browser stand-in.</summary>
    Public Class DispHTMLBody
        Private ReadOnly Browser As AxSHDocVw.AxWebBrowser
        Private _innerHTML As String = ""
        Private _oncontextmenu As Object

        Friend Sub New(ByVal Browser As AxSHDocVw.AxWebBrowser)
            Me.Browser = Browser
            style = New HTMLStyle(Me)
        End Sub

        Public ReadOnly Property style() As HTMLStyle

        Public Property innerHTML() As String
            Get
                Return _innerHTML
            End Get
            Set(ByVal Value As String)
                _innerHTML = If(Value, "")
                Show()
            End Set
        End Property

        ''' <summary>"return false" turns the text box's context menu off.</summary>
        Public Property oncontextmenu() As Object
            Get
                Return _oncontextmenu
            End Get
            Set(ByVal Value As Object)
                _oncontextmenu = Value
                Show()
            End Set
        End Property

        Friend Sub Show()
            Browser.ShowBody(Me)
        End Sub
    End Class

    Public Class HTMLBody
        Inherits DispHTMLBody

        Friend Sub New(ByVal Browser As AxSHDocVw.AxWebBrowser)
            MyBase.New(Browser)
        End Sub
    End Class

    ''' <summary>The body style that the callers set: colour, font family list and font size.</summary>
    Public Class HTMLStyle
        Private ReadOnly Body As DispHTMLBody
        Private _backgroundColor As String = ""
        Private _fontFamily As String = ""
        Private _fontSize As String = ""

        Friend Sub New(ByVal Body As DispHTMLBody)
            Me.Body = Body
        End Sub

        Public Property backgroundColor() As String
            Get
                Return _backgroundColor
            End Get
            Set(ByVal Value As String)
                _backgroundColor = If(Value, "")
                Body.Show()
            End Set
        End Property

        Public Property fontFamily() As String
            Get
                Return _fontFamily
            End Get
            Set(ByVal Value As String)
                _fontFamily = If(Value, "")
                Body.Show()
            End Set
        End Property

        ''' <summary>A size in pixels, such as "11" or "11px".</summary>
        Public Property fontSize() As String
            Get
                Return _fontSize
            End Get
            Set(ByVal Value As String)
                _fontSize = If(Value, "")
                Body.Show()
            End Set
        End Property
    End Class

End Namespace
