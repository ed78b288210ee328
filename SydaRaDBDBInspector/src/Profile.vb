''' <summary>
''' What the Engine compares: a source and a destination of one Type, the tables whose rows are mirrored from
''' the source to the destination, and the rules that edit or ignore the resulting commands.
''' </summary>
Public Class Profile

    ''' <summary>
    ''' A table whose rows are mirrored. Owner is the SQL Server schema (Access has none).
    ''' </summary>
    Public Class MappedTable
        Public Name As String = ""
        Public Owner As String = ""
    End Class

    Public Type As ConnectionSettings.ProfileTypes = ConnectionSettings.ProfileTypes.MSAccess
    Public Name As String = ""
    Public Source As New ConnectionSettings
    Public Destination As New ConnectionSettings
    ''' <summary>Profile.MappedTable items.</summary>
    Public MappingTables As New ArrayList
    ''' <summary>Rules.BaseRule items, applied in this order.</summary>
    Public Rules As New ArrayList

End Class
