' Names the keys under which the application's local settings are read, such as the email subject
' that EmailMessenger reads.
Option Strict On
Option Explicit On
Option Compare Binary
Public Class LocalSettings
    Inherits SydaRa.Forms.Settings
    ''' <summary>
    ''' Members take the values 0 upward in declaration order, so inserting one shifts the value of
    ''' every later member.
    ''' </summary>
    Public Enum Keys
        SkinName
        YPositionOfSplitterOnViewSynchsForm
        ViewSynchsWindowState
        ShowWelcomeForm
        Email_SmtpServer
        Email_FromAddress
        Email_Subject
        Email_SmtpPassword
        Email_SmtpUserName
        Email_SmtpPort
        CheckForUpdates
        ShowTraceForm
        WhenUpdatesLastChecked
        AdminEmail
        OtherSynchsToLinkTo
        GroupPanelIsVisible
        GroupNames
        SendNotificationOnError
        SynchListSortColumn
        SynchListSortDirection
        LastLogFileEmailedTo
    End Enum


End Class
