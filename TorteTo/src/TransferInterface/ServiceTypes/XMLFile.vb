' Delivers synchronization data as an XML file over FTP. Initialize builds the FTP connection from
' the IFtpServerUser settings, and UploadTable depends on it: the DataSet is written to a
' temporary file, uploaded under the transfer key, and the temporary file is removed whatever
' happens. Failures come back inside SynchReturn rather than as exceptions, and Dispose closes and
' releases the connection. Deleting records and creating structure report success without doing
' anything.
Imports TorteTo.TransferInterface.Core
Imports EnterpriseDT.Net.Ftp
Imports System.IO
Imports EnterpriseDT.Util.Debug
Imports System.Xml

Namespace TransferInterface.ServiceTypes
    Public Class XMLFile
        Implements IDisposable, IDBSynchServer

        ''' <summary>
        ''' Created by Initialize through FTPLibrary; Nothing until then.
        ''' </summary>
        Private FTP As EnterpriseDT.Net.Ftp.FTPConnection


        Public ReadOnly Property AppliesToServerUserInterface() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.AppliesToServerUserInterface
            Get
                Return GetType(IFtpServerUser).ToString
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.Description
            Get
                Return "Converts the data to XML format and copies to the destination of your choice"
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.Name
            Get
                Return "Create and send XML file via FTP"
            End Get
        End Property

        Public Sub Initialize(ByVal Synch As TorteTo.SynchronizeBase) Implements TorteTo.TransferInterface.Core.IDBSynchServer.Initialize
            FTP = FTPLibrary.CreateFTPConnection(CType(Synch, TorteTo.TransferInterface.IFtpServerUser))
        End Sub

        Public Sub Dispose() Implements TorteTo.TransferInterface.Core.IDBSynchServer.Dispose, System.IDisposable.Dispose
            ' Closes only a connected session before disposing, and does nothing if Initialize
            ' never ran.
            If Not FTP Is Nothing Then
                If FTP.IsConnected Then
                    FTP.Close()
                End If
                FTP.Dispose()
            End If

        End Sub

        Public Function UploadTable(ByVal Table As System.Data.DataSet, ByVal TransferKey As String) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.UploadTable

            Dim Output As New SydaRaDBSynchInterface.DBSynchServer.SynchReturn
            ' A DataSet with no tables counts as success with no message and nothing uploaded.
            If Table.Tables.Count = 0 Then
                Output.Success = True
                Return Output
            End If
            ' GetTempFileName already creates an empty file, so a failed WriteXml still leaves a
            ' file that has to be deleted here.
            Dim LocalFilePath As String = System.IO.Path.GetTempFileName
            Try
                Table.WriteXml(LocalFilePath)
            Catch ex As Exception
                Try
                    File.Delete(LocalFilePath)
                Catch
                End Try
                Output.Message = "The data could not be serialized to XML (" & ex.Message & ")"
                Output.Success = False
                Return Output
            End Try

            Try

                ' The suffix check ignores case: Orders becomes Orders.xml, while Orders.XML is
                ' kept as is.
                If Not TransferKey.ToLower.EndsWith(".xml") Then
                    TransferKey &= ".xml"
                End If

                FTP.UploadFile(LocalFilePath, TransferKey)

                ' Only the first table's rows are counted: 1 gives "One item uploaded", 3 gives "3
                ' items uploaded".
                If Table.Tables(0).Rows.Count = 1 Then
                    Output.Message = "One item uploaded"
                Else
                    Output.Message = Table.Tables(0).Rows.Count & " items uploaded"
                End If
                Output.Success = True
                Return Output

            Catch ex As Exception
                Output.Message = "The data could not be sent to the FTP server (" & ex.Message & ")"
                Output.Success = False
                Return Output

            Finally
                ' Runs after either Return above, so the temporary file is removed on success and
                ' on FTP failure alike; a failing delete is ignored.
                Try
                    If File.Exists(LocalFilePath) Then
                        File.Delete(LocalFilePath)
                    End If
                Catch ex As Exception
                End Try
            End Try

        End Function


        Public Function DeleteRecords(ByVal Table As System.Data.DataSet, ByVal PrimaryKeys As System.Collections.ArrayList) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.DeleteRecords
            ' Reports success without contacting the FTP server; CreateDatabaseStructure below
            ' does the same.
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
