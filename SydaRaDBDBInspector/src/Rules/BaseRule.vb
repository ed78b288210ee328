Namespace Rules
    ''' <summary>
    ''' A rule of a profile. Apply may edit the command's SQL or set its Ignore flag, and returns True when the
    ''' rule applied to the command.
    ''' </summary>
    Public MustInherit Class BaseRule

        Public MustOverride Function Apply(ByVal Cmd As DBEntities.SqlCommand) As Boolean

    End Class
End Namespace
