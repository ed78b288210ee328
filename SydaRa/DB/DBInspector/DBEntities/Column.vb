Namespace SydaRa.DB.DBInspector.DBEntities
    ''' <summary>
    ''' A column of a table: its name (DisplayName), SQL type, size, nullability and whether it is part of
    ''' the primary key. Mappings keep lists of these through XmlSerializer.
    ''' </summary>
    <Serializable()>
    Public Class Column

        Public Property DisplayName As String = ""
        Public Property SQLColumnType As ColumnTypes = ColumnTypes.none
        Public Property MaxLength As Integer = 0
        Public Property IsNullable As Boolean = True
        Public Property PrimaryKey As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(Name As String, SQLColumnType As ColumnTypes, PrimaryKey As Boolean)
            Me.DisplayName = Name
            Me.SQLColumnType = SQLColumnType
            Me.PrimaryKey = PrimaryKey
        End Sub

        ''' <summary>
        ''' The column's name. Formatted, a name that SQL cannot take bare (a space, a symbol, a leading
        ''' digit) comes in brackets; otherwise, and always with Formatted False, it is the bare name that
        ''' reads the column from a row.
        ''' </summary>
        Public Function Name(Optional Formatted As Boolean = True) As String
            If Formatted AndAlso DisplayName <> "" AndAlso (Char.IsDigit(DisplayName(0)) OrElse Not DisplayName.All(Function(C) Char.IsLetterOrDigit(C) OrElse C = "_"c)) Then
                Return "[" & DisplayName & "]"
            End If
            Return DisplayName
        End Function

        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

    End Class
End Namespace
