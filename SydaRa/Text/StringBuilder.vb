Namespace SydaRa.Text
    ''' <summary>
    ''' Joins the appended items with a separator. With SkipEmptyItems, empty items are left out.
    ''' </summary>
    Public Class StringBuilder
        Private ReadOnly Items As System.Text.StringBuilder
        Private ReadOnly Separator As String
        Private ReadOnly SkipEmptyItems As Boolean
        ''' <summary>
        ''' Count counts kept items, not characters. A separator goes before each kept item except
        ''' the first. With ", " and SkipEmptyItems, appending "a", "" and "b" gives "a, b"; without
        ''' SkipEmptyItems it gives "a, , b".
        ''' </summary>
        Private Count As Integer = 0

        Public Sub New()
            Me.New("", 100, False)
        End Sub

        Public Sub New(Separator As String)
            Me.New(Separator, 100, False)
        End Sub

        Public Sub New(Separator As String, Capacity As Integer, SkipEmptyItems As Boolean)
            Me.Items = New System.Text.StringBuilder(Capacity)
            ' A Nothing separator becomes an empty one, so Append never appends Nothing.
            Me.Separator = If(Separator, "")
            Me.SkipEmptyItems = SkipEmptyItems
        End Sub

        Public Sub Append(Item As String)
            If SkipEmptyItems AndAlso String.IsNullOrEmpty(Item) Then Return
            If Count > 0 Then Items.Append(Separator)
            Items.Append(Item)
            Count += 1
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                ' This is the length in characters, separators included. With SkipEmptyItems, a
                ' Length of 0 means no item was kept.
                Return Items.Length
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Items.ToString
        End Function
    End Class
End Namespace
