Imports SydaRa.DB.DBInspector.DBEntities

''' <summary>
''' Inspects a Microsoft SQL Server database and writes Transact-SQL DDL. Tables are read with their schema
''' as the owner.
''' </summary>
Public Class MSSqlInspector
    Inherits BaseInspector

    ''' <summary>
    ''' For a saved inspector read back from disk: it has no connection.
    ''' </summary>
    Public Sub New()
        MyBase.New(New MSSqlServer)
    End Sub

    Public Sub New(ByVal Database As MSSqlServer)
        MyBase.New(Database)
    End Sub

    Protected Overrides Function FormatColumnType(ByVal C As Column) As String
        Select Case C.SQLColumnType
            Case ColumnTypes.dbInteger
                Select Case C.MaxLength
                    Case 1
                        Return "tinyint"
                    Case 2
                        Return "smallint"
                    Case 8
                        Return "bigint"
                    Case Else
                        Return "int"
                End Select
            Case ColumnTypes.dbDouble
                If C.MaxLength = 4 Then Return "real"
                Return "float"
            Case ColumnTypes.dbDateTime, ColumnTypes.dbDate, ColumnTypes.Date
                Return "datetime"
            Case ColumnTypes.dbBOOL, ColumnTypes.dbBit, ColumnTypes.DBBoolean, ColumnTypes.Boolean
                Return "bit"
            Case ColumnTypes.UnknownType, ColumnTypes.none
                Return "varbinary(max)"
            Case ColumnTypes.dbChar
                If C.MaxLength > 0 AndAlso C.MaxLength <= 4000 Then Return "nchar(" & C.MaxLength & ")"
        End Select
        If C.MaxLength > 0 AndAlso C.MaxLength <= 4000 Then Return "nvarchar(" & C.MaxLength & ")"
        Return "nvarchar(max)"
    End Function

End Class
