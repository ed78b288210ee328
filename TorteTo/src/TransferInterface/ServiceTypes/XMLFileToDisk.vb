' Saves synchronization data as an XML file in a directory that Initialize takes from the
' IFileServerUser settings. UploadTable creates that directory when it is missing and writes the
' DataSet under the transfer key with an .xml suffix; errors are returned inside SynchReturn
' instead of thrown. Deleting records and creating structure report success without touching the
' disk.
Imports TorteTo.TransferInterface.Core
Imports System.IO

Namespace TransferInterface.ServiceTypes
    Public Class XMLFileToDisk
        Implements IDisposable, IDBSynchServer

        ''' <summary>
        ''' Set by Initialize; UploadTable both creates this directory and combines it with the file
        ''' name.
        ''' </summary>
        Private DestinationDirectory As String = ""

        Public ReadOnly Property AppliesToServerUserInterface() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.AppliesToServerUserInterface
            Get
                Return GetType(IFileServerUser).ToString
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.Description
            Get
                Return "Converts the data to XML format and saves to a location on your network"
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.Name
            Get
                Return "Create XML file and save to disk/network location"
            End Get
        End Property


        Public Sub Initialize(ByVal Synch As TorteTo.SynchronizeBase) Implements TorteTo.TransferInterface.Core.IDBSynchServer.Initialize
            DestinationDirectory = CType(Synch, TorteTo.TransferInterface.IFileServerUser).SaveToDirectory
        End Sub


        Public Sub Dispose() Implements TorteTo.TransferInterface.Core.IDBSynchServer.Dispose, System.IDisposable.Dispose

        End Sub


        Public Function UploadTable(ByVal Table As System.Data.DataSet, ByVal TransferKey As String) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.UploadTable
            Dim Output As New SydaRaDBSynchInterface.DBSynchServer.SynchReturn
            ' No tables means nothing to write, and this is reported as success.
            If Table.Tables.Count = 0 Then
                Output.Success = True
                Return Output
            End If

            Try
                ' DirectoryInfo.Create also builds missing parent folders. Any failure, including
                ' an invalid path, returns an error that names the directory but not the exception
                ' text.
                Dim D As New DirectoryInfo(DestinationDirectory)
                If Not D.Exists Then
                    D.Create()
                End If
            Catch ex As Exception
                Output.Message = "The destination directory could not be created at " & DestinationDirectory
                Output.Success = False
                Return Output
            End Try

            Try
                ' The suffix check ignores case, so Orders becomes Orders.xml. WriteXml overwrites
                ' an existing file of the same name.
                If Not TransferKey.ToLower.EndsWith(".xml") Then
                    TransferKey &= ".xml"
                End If
                Dim FilePath As String = System.IO.Path.Combine(DestinationDirectory, TransferKey)

                Table.WriteXml(FilePath)
                ' Success carries an empty message, unlike the row count reported by XMLFile.
                Output.Message = ""
                Output.Success = True
                Return Output
            Catch ex As Exception
                Output.Message = "The data could not be serialized to XML (" & ex.Message & ")"
                Output.Success = False
                Return Output
            End Try

        End Function


        Public Function DeleteRecords(ByVal Table As System.Data.DataSet, ByVal PrimaryKeys As System.Collections.ArrayList) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.DeleteRecords
            ' Reports success without writing anything; CreateDatabaseStructure below does the
            ' same.
            Dim Output As New SydaRaDBSynchInterface.DBSynchServer.SynchReturn
            Output.Success = True
            Return Output
        End Function

        Public Function CreateDatabaseStructure(ByVal TableName As String, ByVal Columns As System.Collections.ArrayList) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.CreateDatabaseStructure
            Dim Output As New SydaRaDBSynchInterface.DBSynchServer.SynchReturn
            Output.Success = True
            Return Output
        End Function

    End Class

End Namespace
