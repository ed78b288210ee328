' Stand-in for the Microsoft Jet engine: turns the Jet SQL that the parts send into SQLite's dialect.
' Handled: "select top n" (becomes "limit n"), #date# literals, True/False, "double-quoted" strings, and in
' "create table" / "alter table ... add" the Jet text types (string, memo, text(n), ...), which become TEXT
' columns that compare and sort without case through the JETTEXT collation, as Jet does.
Imports System.Globalization
Imports System.Text

Public NotInheritable Class JetSql

    ''' <summary>
    ''' Canonical text of a stored date and time. Both the date literals and the columns use it, so
    ''' equal dates compare equal, and Mono.Data.Sqlite reads it back as a DateTime.
    ''' </summary>
    Public Const DATE_FORMAT As String = "yyyy-MM-dd HH:mm:ss"

    Private Shared ReadOnly TextTypes As String() = {"TEXT", "STRING", "MEMO", "NOTE", "LONGTEXT", "LONGCHAR", "CHAR", "VARCHAR", "NCHAR", "NVARCHAR", "NTEXT", "CHARACTER", "ALPHANUMERIC"}

    Private Enum Kinds
        Space
        Word
        Text
        Name
        Other
    End Enum

    Private Class Token
        Public Kind As Kinds
        Public Value As String
        Public Sub New(Kind As Kinds, Value As String)
            Me.Kind = Kind
            Me.Value = Value
        End Sub
    End Class

    Private Sub New()
    End Sub

    Public Shared Function Translate(Sql As String) As String
        Dim Tokens As List(Of Token) = Tokenize(Sql)
        Dim Words As New List(Of Integer)
        For I As Integer = 0 To Tokens.Count - 1
            If Tokens(I).Kind = Kinds.Word Then Words.Add(I)
        Next
        Dim Limit As String = ""
        Dim Depth As Integer = 0
        For I As Integer = 0 To Tokens.Count - 1
            Dim T As Token = Tokens(I)
            If T.Value = "(" Then Depth += 1
            If T.Value = ")" Then Depth -= 1
            If T.Kind <> Kinds.Word Then Continue For
            Select Case T.Value.ToUpperInvariant
                Case "TRUE"
                    T.Value = "1"
                Case "FALSE"
                    T.Value = "0"
                Case "TOP"
                    ' "select [distinct] top n": the outer statement's n becomes a trailing "limit n".
                    Dim W As Integer = Words.IndexOf(I)
                    Dim Before As String = If(W > 0, Tokens(Words(W - 1)).Value.ToUpperInvariant, "")
                    If Depth = 0 AndAlso W > 0 AndAlso W + 1 < Words.Count AndAlso (Before = "SELECT" OrElse Before = "DISTINCT") _
                        AndAlso IsWhole(Tokens(Words(W + 1)).Value) Then
                        Limit = Tokens(Words(W + 1)).Value
                        For J As Integer = I To Words(W + 1)
                            Tokens(J).Value = ""
                        Next
                    End If
            End Select
        Next
        TranslateColumnTypes(Tokens, Words)

        Dim Ret As New StringBuilder
        For Each T As Token In Tokens
            Ret.Append(T.Value)
        Next
        Dim Result As String = Ret.ToString.TrimEnd().TrimEnd(";"c)
        If Limit <> "" Then Result &= " limit " & Limit
        Return Result
    End Function

    ''' <summary>
    ''' The column definitions of "create table x (...)" and "alter table x add [column] ...": text types
    ''' become TEXT (SQLite would store "string" and "memo" values as numbers where they look like one)
    ''' and get the JETTEXT collation.
    ''' </summary>
    Private Shared Sub TranslateColumnTypes(Tokens As List(Of Token), Words As List(Of Integer))
        If Words.Count < 3 Then Return
        Dim First As String = Tokens(Words(0)).Value.ToUpperInvariant & " " & Tokens(Words(1)).Value.ToUpperInvariant
        Dim Start As Integer
        If First = "CREATE TABLE" Then
            Start = Tokens.FindIndex(Function(T) T.Value = "(")
            If Start < 0 Then Return
            Start += 1
        ElseIf First = "ALTER TABLE" Then
            Dim AddWord As Integer = Words.FindIndex(Function(W) Tokens(W).Value.ToUpperInvariant = "ADD")
            If AddWord < 0 Then Return
            Start = Words(AddWord) + 1
            If AddWord + 1 < Words.Count AndAlso Tokens(Words(AddWord + 1)).Value.ToUpperInvariant = "COLUMN" Then Start = Words(AddWord + 1) + 1
        Else
            Return
        End If

        ' Each definition: name, type, an optional "(size)", then anything else up to the next top-level comma.
        Dim I As Integer = Start
        Do While I < Tokens.Count
            Dim NameAt As Integer = NextToken(Tokens, I)
            If NameAt < 0 Then Return
            Dim TypeAt As Integer = NextToken(Tokens, NameAt + 1)
            Dim Key As String = Tokens(NameAt).Value.ToUpperInvariant
            If TypeAt >= 0 AndAlso Tokens(TypeAt).Kind = Kinds.Word AndAlso Array.IndexOf(New String() {"CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK"}, Key) < 0 _
                AndAlso Array.IndexOf(TextTypes, Tokens(TypeAt).Value.ToUpperInvariant) >= 0 Then
                Dim TypeName As String = Tokens(TypeAt).Value.ToUpperInvariant
                If Not TypeName.Contains("CHAR") AndAlso Not TypeName.Contains("TEXT") Then Tokens(TypeAt).Value = "text"
                Dim EndAt As Integer = TypeAt
                Dim SizeAt As Integer = NextToken(Tokens, TypeAt + 1)
                If SizeAt >= 0 AndAlso Tokens(SizeAt).Value = "(" Then EndAt = Tokens.FindIndex(SizeAt, Function(T) T.Value = ")")
                If EndAt < 0 Then Return
                Tokens.Insert(EndAt + 1, New Token(Kinds.Other, " COLLATE JETTEXT"))
            End If
            ' On to the comma that ends this definition.
            Dim Depth As Integer = 0
            I = NameAt
            Do While I < Tokens.Count
                If Tokens(I).Value = "(" Then Depth += 1
                If Tokens(I).Value = ")" Then
                    If Depth = 0 Then Return
                    Depth -= 1
                End If
                If Tokens(I).Value = "," AndAlso Depth = 0 Then Exit Do
                I += 1
            Loop
            I += 1
        Loop
    End Sub

    Private Shared Function NextToken(Tokens As List(Of Token), From As Integer) As Integer
        For I As Integer = From To Tokens.Count - 1
            If Tokens(I).Kind <> Kinds.Space Then Return I
        Next
        Return -1
    End Function

    Private Shared Function IsWhole(Value As String) As Boolean
        Return Value <> "" AndAlso Value.All(Function(C) Char.IsDigit(C))
    End Function

    Private Shared Function Tokenize(Sql As String) As List(Of Token)
        Dim Tokens As New List(Of Token)
        Dim I As Integer = 0
        Do While I < Sql.Length
            Dim C As Char = Sql(I)
            Dim J As Integer = I + 1
            If Char.IsWhiteSpace(C) Then
                Do While J < Sql.Length AndAlso Char.IsWhiteSpace(Sql(J))
                    J += 1
                Loop
                Tokens.Add(New Token(Kinds.Space, Sql.Substring(I, J - I)))
            ElseIf Char.IsLetterOrDigit(C) OrElse C = "_"c Then
                Do While J < Sql.Length AndAlso (Char.IsLetterOrDigit(Sql(J)) OrElse Sql(J) = "_"c)
                    J += 1
                Loop
                Tokens.Add(New Token(Kinds.Word, Sql.Substring(I, J - I)))
            ElseIf C = "'"c OrElse C = """"c Then
                ' A string in either quote, with the quote doubled inside. Jet reads "x" as a string too.
                Dim Value As New StringBuilder
                Do
                    If J >= Sql.Length Then Throw New Exception("Syntax error in string in query expression '" & Sql & "'.")
                    If Sql(J) = C Then
                        If J + 1 < Sql.Length AndAlso Sql(J + 1) = C Then
                            Value.Append(C)
                            J += 2
                            Continue Do
                        End If
                        J += 1
                        Exit Do
                    End If
                    Value.Append(Sql(J))
                    J += 1
                Loop
                Tokens.Add(New Token(Kinds.Text, "'" & Value.ToString.Replace("'", "''") & "'"))
            ElseIf C = "["c Then
                J = Sql.IndexOf("]"c, I)
                If J < 0 Then Throw New Exception("Invalid bracketing of name '" & Sql.Substring(I) & "'.")
                J += 1
                Tokens.Add(New Token(Kinds.Name, Sql.Substring(I, J - I)))
            ElseIf C = "#"c Then
                J = Sql.IndexOf("#"c, I + 1)
                If J < 0 Then Throw New Exception("Syntax error in date in query expression '" & Sql & "'.")
                Tokens.Add(New Token(Kinds.Text, "'" & ParseDate(Sql.Substring(I + 1, J - I - 1), Sql).ToString(DATE_FORMAT, CultureInfo.InvariantCulture) & "'"))
                J += 1
            Else
                Tokens.Add(New Token(Kinds.Other, C.ToString))
            End If
            I = J
        Loop
        Return Tokens
    End Function

    ''' <summary>
    ''' A Jet date literal: year first when the first number has four digits (#2024 01 5 13:22:11#,
    ''' #2024-01-05#), else month/day/year (#1/5/2024 1:22:11 PM#). Two-digit years are 1930-2029.
    ''' A time alone falls on 30 December 1899.
    ''' </summary>
    Public Shared Function ParseDate(Literal As String, Optional Sql As String = "") As Date
        Dim Text As String = Literal.Trim.ToUpperInvariant
        Dim Pm As Boolean = Text.EndsWith("PM")
        Dim Am As Boolean = Text.EndsWith("AM")
        Dim Parts As New List(Of String)
        For Each P As String In Text.Split(New Char() {" "c, "/"c, "-"c, ":"c, "."c, "T"c, "A"c, "P"c, "M"c}, StringSplitOptions.RemoveEmptyEntries)
            Parts.Add(P)
        Next
        Try
            Dim N As Integer() = Parts.Select(Function(P) Integer.Parse(P, CultureInfo.InvariantCulture)).ToArray
            Dim Y As Integer = 1899, Mo As Integer = 12, D As Integer = 30, TimeAt As Integer = 0
            If Not (N.Length <= 3 AndAlso Text.Contains(":")) Then
                If Parts(0).Length = 4 Then
                    Y = N(0) : Mo = N(1) : D = N(2)
                Else
                    Mo = N(0) : D = N(1) : Y = N(2)
                    If Parts(2).Length <= 2 Then Y += If(Y < 30, 2000, 1900)
                End If
                TimeAt = 3
            End If
            Dim H As Integer = If(N.Length > TimeAt, N(TimeAt), 0)
            If Pm AndAlso H < 12 Then H += 12
            If Am AndAlso H = 12 Then H = 0
            Return New Date(Y, Mo, D, H, If(N.Length > TimeAt + 1, N(TimeAt + 1), 0), If(N.Length > TimeAt + 2, N(TimeAt + 2), 0))
        Catch ex As Exception
            Throw New Exception("Syntax error in date in query expression '" & If(Sql = "", Literal, Sql) & "'.")
        End Try
    End Function

End Class
