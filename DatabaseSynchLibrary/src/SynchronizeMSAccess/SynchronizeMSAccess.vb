' Plugs a Microsoft Access source into the synchronization framework. It supplies a display name
' and description, a settings editor, a settings check and the creation of the source database
' object. The constructor pre-fills the workgroup path from the user's default Access system.mdw
' when that file exists. CreateSourceDatabase later passes both paths to MSAccess and throws if no
' source path is set. CheckSettings adds a file-existence check to the base class's common checks.
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector
Imports SydaRa.Forms.Common
Imports System.IO
Imports TorteTo
Imports DatabaseSynchLibrary.synchronizeDatabase
Imports SydaRa.GeneralFunctions
Imports SydaRa
Imports SydaRa.Text


Namespace SynchronizeMSAccess

    Public Class SynchronizeMSAccess
        Inherits synchronizeDatabase.SynchronizeDatabase



        ''' <summary>
        ''' Path to the source .mdb. When it is empty, CreateSourceDatabase throws and CheckSettings
        ''' reports an error.
        ''' </summary>
        Public SourceMDBPath As String
        ''' <summary>
        ''' Workgroup file passed to MSAccess. It stays Nothing unless the constructor finds the
        ''' default system.mdw.
        ''' </summary>
        Public SourceMDBWorkGroupPath As String

        Protected Overrides Sub CreateSourceDatabase()
            ' VB string comparison treats Nothing as "", so an unset path also falls through to
            ' the exception.
            If SourceMDBPath <> "" Then
                _SourceDB = New MSAccess(SourceMDBPath, SourceMDBWorkGroupPath, "", "")
            Else
                Throw New Exception("No source database has been specified")
            End If
        End Sub


        Private Sub CreateMappingDatabaseStructure()
            Try
                Dim ml As MappingLoader = New MappingLoader
                ' The connection is opened here and closed in Finally, so it is released even when
                ' loading the mappings fails. Errors are written to the trace rather than
                ' rethrown.
                MappingDB.OpenConnection()
                ml.CreateMappingsInDatabase(MappingDB, Me)
                Trace.WriteLine("The transport data structure is valid")
            Catch e As Exception
                Trace.WriteLine("The transport data may not have been loaded: " + e.Message, "error")
            Finally
                MappingDB.CloseConnection()
            End Try
        End Sub

#Region "Implement"

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "Microsoft Access Database"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Transfers data from a specified Microsoft Access database"
            End Get
        End Property

        Public Overrides Function GetSettingsControl() As SettingsControlBase
            Dim sc As SettingsControl = New SettingsControl
            ' Links the new control to this instance so it edits these settings.
            sc.SynchToEdit = Me
            Return sc
        End Function

        Public Overrides Function CheckSettings() As String
            Dim sb As StringBuilder = New StringBuilder(vbCrLf, 100, True)
            sb.Append(CheckCommonSettings())
            If SourceMDBPath <> "" Then
                Dim fi As FileInfo = New FileInfo(SourceMDBPath)
                ' Only existence is tested; the file is not opened or validated as an Access
                ' database.
                If Not fi.Exists Then sb.Append("The specified Microsoft Access database does not exist")
            Else
                sb.Append("No database has been specified")
            End If
            Return sb.ToString()
        End Function

#End Region

        Public Sub New()
            Try
                ' Builds the per-user application data folder path followed by
                ' Microsoft\Access\system.mdw.
                Dim workgroupFileName As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft\Access\system.mdw")
                If File.Exists(workgroupFileName) Then _
                    SourceMDBWorkGroupPath = workgroupFileName
            Catch

            End Try
        End Sub

    End Class

End Namespace
