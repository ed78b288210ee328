Namespace SydaRa
    ''' <summary>
    ''' Forgiving conversions: Nothing, DBNull and values that do not convert give "", 0, False, 0 or Nothing.
    ''' </summary>
    Public Module Conversion

        ''' <summary>
        ''' Nothing and DBNull both count as empty, so a missing value and a database null get the
        ''' same default.
        ''' </summary>
        Private Function IsEmpty(Value As Object) As Boolean
            Return Value Is Nothing OrElse TypeOf Value Is DBNull
        End Function

        Public Function ToText(Value As Object) As String
            If IsEmpty(Value) Then Return ""
            Try
                ' CStr throws for values with no string conversion, and then ToString is used
                ' instead, so only empty values give "".
                Return CStr(Value)
            Catch ex As Exception
                Return Value.ToString
            End Try
        End Function

        Public Function ToInteger(Value As Object) As Integer
            If IsEmpty(Value) Then Return 0
            Try
                ' CInt rounds halves to even (2.5 gives 2, 3.5 gives 4); text that is not a
                ' number, or a value outside Integer range, gives 0.
                Return CInt(Value)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Public Function ToBoolean(Value As Object) As Boolean
            If IsEmpty(Value) Then Return False
            ' CBool reads "True" or "False" or numeric text, so "0" gives False and "5" gives
            ' True.
            Try
                Return CBool(Value)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Function ToDouble(Value As Object) As Double
            If IsEmpty(Value) Then Return 0
            Try
                Return CDbl(Value)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Public Function ToDate(Value As Object) As Date
            ' Nothing here is Date.MinValue, which DBUpdater by default writes as NULL.
            If IsEmpty(Value) Then Return Nothing
            Try
                Return CDate(Value)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Module
End Namespace
