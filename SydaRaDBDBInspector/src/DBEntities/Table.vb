Namespace DBEntities
    ''' <summary>
    ''' A table as an inspector read it: its owner (the SQL Server schema; empty for Access), name and columns.
    ''' A saved inspector keeps its tables in this form.
    ''' </summary>
    Public Class Table

        Public Owner As String = ""
        Public Name As String = ""
        Public Columns As New List(Of Column)

        ''' <summary>
        ''' The column of that name, compared without case, or Nothing.
        ''' </summary>
        Public Function FindColumn(ByVal Name As String) As Column
            Dim C As Column
            For Each C In Me.Columns
                If String.Equals(C.Name(False), Name, StringComparison.OrdinalIgnoreCase) Then Return C
            Next
            Return Nothing
        End Function

    End Class
End Namespace
