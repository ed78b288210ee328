''' <summary>
''' Where one side of a profile is: an Access file (with its workgroup, user and password) or a SQL Server
''' database. With LoadFromSerializedFilePath, the side is an inspector saved earlier at SerializedFilePath.
''' </summary>
Public Class ConnectionSettings

    Public Enum ProfileTypes
        MSAccess
        SqlServer
    End Enum

    Public MsAccessFile As String = ""
    Public MsAccessWorkgroup As String = ""
    Public MsAccessUsername As String = ""
    Public MsAccessPassword As String = ""

    Public MsSqlServer As String = ""
    Public MsSqlDatabase As String = ""
    Public MsSqlUsername As String = ""
    Public MsSqlPassword As String = ""

    Public LoadFromSerializedFilePath As Boolean = False
    Public SerializedFilePath As String = ""

End Class
