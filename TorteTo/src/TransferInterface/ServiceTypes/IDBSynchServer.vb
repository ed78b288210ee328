' Contract for a transfer service type: it uploads a DataSet under a transfer key, deletes records
' by primary key and creates table structure, each reporting a SynchReturn.
Imports SydaRaDBSynchInterface.DBSynchServer
Imports SydaRa
Namespace TransferInterface.Core
Public Interface IDBSynchServer


    ReadOnly Property Name() As String
    ReadOnly Property Description() As String
    Function UploadTable(ByVal Table As System.Data.DataSet, ByVal TransferKey As String) As SynchReturn
    Function DeleteRecords(ByVal Table As System.Data.DataSet, ByVal PrimaryKeys As ArrayList) As SynchReturn
    Sub Initialize(ByVal Synch As SynchronizeBase)

    Function CreateDatabaseStructure(ByVal TableName As String, ByVal Columns As ArrayList) As SynchReturn

    ''' <summary>
    ''' Compared with GetType(...).ToString of one of the three user interfaces by the settings
    ''' control to pick the panel to show and save.
    ''' </summary>
    ReadOnly Property AppliesToServerUserInterface() As String
    Sub Dispose()
End Interface
End Namespace
Namespace TransferInterface.ServiceTypes
''' <summary>
''' The name that the callers use; the service types implement its members as Core.IDBSynchServer.
''' </summary>
Public Interface IDBSynchServer
    Inherits Core.IDBSynchServer
End Interface
End Namespace
