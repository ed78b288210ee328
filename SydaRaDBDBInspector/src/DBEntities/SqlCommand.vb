Namespace DBEntities
    ''' <summary>
    ''' One change for a database: its SQL statements, run in order, with what the change is and what the user
    ''' should know before running it. Rules edit the SQL or set Ignore; RestoreOriginalSql takes the SQL back
    ''' to what BackupSql kept.
    ''' </summary>
    Public Class SqlCommand

        Public Enum SqlCommandTypes
            DropTable
            CreateTable
            AddColumn
            AlterColumn
            DropColumn
            MirrorData
        End Enum

        Public Type As SqlCommandTypes
        Public Description As String
        ''' <summary>The statements, as Strings.</summary>
        Public SQL As New ArrayList
        Public DescriptionOfCurrentObject As New Text.StringBuilder(vbCrLf, 100, True)
        Public UserComment As New Text.StringBuilder(vbCrLf, 100, True)
        ''' <summary>What the rules changed in the SQL, one line each.</summary>
        Public ReplaceTextRuleMsg As New Text.StringBuilder(vbCrLf, 100, True)
        ''' <summary>An ignored command is left out of the inspector's SelectedSql.</summary>
        Public Ignore As Boolean = False

        Private OriginalSql As ArrayList

        Public Sub New(ByVal Type As SqlCommandTypes, ByVal Description As String, ByVal DescriptionOfCurrentObject As String, ByVal UserComment As String)
            Me.Type = Type
            Me.Description = Description
            Me.DescriptionOfCurrentObject.Append(DescriptionOfCurrentObject)
            Me.UserComment.Append(UserComment)
        End Sub

        Public Sub BackupSql()
            Me.OriginalSql = New ArrayList(Me.SQL)
        End Sub

        ''' <summary>
        ''' Before any BackupSql, the SQL stays as it is.
        ''' </summary>
        Public Sub RestoreOriginalSql()
            If Me.OriginalSql IsNot Nothing Then Me.SQL = New ArrayList(Me.OriginalSql)
        End Sub

    End Class
End Namespace
