Imports SydaRa.DB.DBInspector.DBEntities

''' <summary>
''' Inspects a Microsoft Access database and writes Jet DDL.
''' </summary>
Public Class MSAccessInspector
    Inherits BaseInspector

    ''' <summary>
    ''' For a saved inspector read back from disk: it has no connection.
    ''' </summary>
    Public Sub New()
        MyBase.New(New MSAccess)
    End Sub

    Public Sub New(ByVal Database As MSAccess)
        MyBase.New(Database)
    End Sub

    Protected Overrides Function FormatColumnType(ByVal C As Column) As String
        Select Case C.SQLColumnType
            Case ColumnTypes.dbInteger
                Select Case C.MaxLength
                    Case 1
                        Return "byte"
                    Case 2
                        Return "smallint"
                    Case Else
                        Return "integer"
                End Select
            Case ColumnTypes.dbDouble
                If C.MaxLength = 4 Then Return "single"
                Return "double"
            Case ColumnTypes.dbDateTime, ColumnTypes.dbDate, ColumnTypes.Date
                Return "datetime"
            Case ColumnTypes.dbBOOL, ColumnTypes.dbBit, ColumnTypes.DBBoolean, ColumnTypes.Boolean
                Return "bit"
            Case ColumnTypes.UnknownType, ColumnTypes.none
                Return "longbinary"
        End Select
        ' Text: up to 255 characters in a text field, longer in a memo.
        If C.MaxLength > 0 AndAlso C.MaxLength <= 255 Then Return "text(" & C.MaxLength & ")"
        Return "memo"
    End Function

    ''' <summary>
    ''' Jet needs the word COLUMN here.
    ''' </summary>
    Protected Overrides Function AddColumnSql(ByVal TableName As String, ByVal ColumnDefinition As String) As String
        Return "alter table " & TableName & " add column " & ColumnDefinition
    End Function

End Class
