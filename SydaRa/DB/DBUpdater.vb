Imports System.Globalization

Namespace SydaRa.DB
    ''' <summary>
    ''' Builds an insert or update statement from fields added one by one. Names go in as given (format
    ''' them first where the dialect needs it). Dates go between the date delimiter ("#" for Access, "'"
    ''' elsewhere) in the format given with them.
    ''' </summary>
    Public Class DBUpdater

        Private ReadOnly TableName As String
        Private ReadOnly DateDelimiter As String
        Private ReadOnly EmptyDateIsNull As Boolean
        Private ReadOnly Names As New List(Of String)
        Private ReadOnly Values As New List(Of String)

        ''' <summary>
        ''' The condition of UpdateSQL, without "where"; empty updates every row.
        ''' </summary>
        Public WhereClause As String

        ''' <summary>
        ''' With EmptyDateIsNull (the default), Date.MinValue is written as NULL; without it, as a date
        ''' like any other, so that it equals the same date written through FormatFieldValue.
        ''' </summary>
        Public Sub New(TableName As String, WhereClause As String, DateDelimiter As String, Optional EmptyDateIsNull As Boolean = True)
            Me.TableName = TableName
            Me.WhereClause = WhereClause
            Me.DateDelimiter = DateDelimiter
            Me.EmptyDateIsNull = EmptyDateIsNull
        End Sub

        Private Sub Add(Name As String, Literal As String)
            Names.Add(Name)
            Values.Add(Literal)
        End Sub

        ''' <summary>
        ''' Text in quotes; Nothing or DBNull is NULL.
        ''' </summary>
        Public Sub AddField(Name As String, Value As Object)
            If Value Is Nothing OrElse TypeOf Value Is DBNull Then
                Add(Name, "NULL")
            Else
                Add(Name, "'" & Conversion.ToText(Value).Replace("'", "''") & "'")
            End If
        End Sub

        Public Sub AddField(Name As String, Value As Date, Format As String)
            If EmptyDateIsNull AndAlso Value = Date.MinValue Then
                Add(Name, "NULL")
            Else
                Add(Name, DateDelimiter & Value.ToString(Format, CultureInfo.InvariantCulture) & DateDelimiter)
            End If
        End Sub

        ''' <summary>
        ''' A number; with ZeroIsNull, 0 is written as NULL (left for the database to fill).
        ''' </summary>
        Public Sub AddField(Name As String, Value As Double, ZeroIsNull As Boolean)
            If ZeroIsNull AndAlso Value = 0 Then
                Add(Name, "NULL")
            Else
                Add(Name, Value.ToString("G15", CultureInfo.InvariantCulture))
            End If
        End Sub

        Public Sub AddField(Name As String, Value As Boolean)
            Add(Name, If(Value, "True", "False"))
        End Sub

        Public Function InsertSQL() As String
            Return "insert into " & TableName & " (" & String.Join(", ", Names) & ") values (" & String.Join(", ", Values) & ")"
        End Function

        Public Function UpdateSQL() As String
            Dim Sets As New List(Of String)
            For I As Integer = 0 To Names.Count - 1
                Sets.Add(Names(I) & "=" & Values(I))
            Next
            Dim SQL As String = "update " & TableName & " set " & String.Join(", ", Sets)
            If WhereClause IsNot Nothing AndAlso WhereClause.Trim <> "" Then SQL &= " where " & WhereClause
            Return SQL
        End Function

    End Class
End Namespace
