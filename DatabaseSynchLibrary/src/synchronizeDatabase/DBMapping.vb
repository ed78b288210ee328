' Describes one table to transfer: its name, an optional Where filter, the columns to copy and the
' primary-key columns. All of this is public state so that XmlSerializer can save and load it. The
' read-only properties derive values from those lists: a field list built from the columns, and
' the first primary key's name and SQL type.
Imports SydaRa.DB.DBInspector.DBEntities
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic
Imports System.Collections
Imports SydaRa
Imports SydaRa.DB
Imports SydaRa.Text

Namespace synchronizeDatabase

    Public Class DBMapping


#Region "Table Related"
        Private _Tablename As String = ""
        Private _Where As String = ""

        ''' <summary>
        ''' Each entry must be a Column; XmlElement makes XmlSerializer write every one as a
        ''' repeated element rather than a wrapped array.
        ''' </summary>
        <XmlElement(GetType(Column))> Public Columns As ArrayList = New ArrayList
        <XmlElement(GetType(Column))> Public PrimaryKeys As ArrayList = New ArrayList

        Public Property Where() As String
            Get
                Return _Where
            End Get
            Set(ByVal Value As String)
                _Where = Value
            End Set
        End Property

        Public Property TableName() As String
            Get
                Return _Tablename
            End Get
            Set(ByVal Value As String)
                _Tablename = Value
            End Set
        End Property

        Public ReadOnly Property Fields() As String
            Get
                Dim c As Column
                Dim sb As StringBuilder = New StringBuilder(",")
                ' Appends the column names in list order to a builder created with a comma.
                For Each c In Columns
                    sb.Append(c.Name)
                Next
                Return sb.ToString
            End Get
        End Property

        Public ReadOnly Property PrimaryKey() As String
            Get
                ' Returns "" when no key is defined. Otherwise only the first key counts, so keys
                ' ID and Code give "ID".
                If PrimaryKeys.Count = 0 Then Return ""
                Return CType(PrimaryKeys(0), Column).Name
            End Get
        End Property

        Public ReadOnly Property PrimaryKeyType() As ColumnTypes
            Get
                ' Reads the first primary key's type, like PrimaryKey, but with no empty check.
                Return CType(PrimaryKeys(0), Column).SQLColumnType
            End Get
        End Property

#End Region

    End Class

End Namespace
