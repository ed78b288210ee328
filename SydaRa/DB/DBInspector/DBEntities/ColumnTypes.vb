Namespace SydaRa.DB.DBInspector.DBEntities
    ''' <summary>
    ''' The SQL type of a column. The names are stored in mappings and read back with Enum.Parse, so each
    ''' name the parts use is kept as it is spelled there.
    ''' </summary>
    Public Enum ColumnTypes
        none
        UnknownType
        dbString
        dbText
        dbChar
        VarChar
        Text
        [String]
        Memo
        dbDateTime
        dbDate
        [Date]
        dbBOOL
        dbBit
        DBBoolean
        [Boolean]
        dbInteger
        dbDouble
    End Enum
End Namespace
