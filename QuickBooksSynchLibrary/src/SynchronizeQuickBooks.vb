' Pulls data out of a QuickBooks company file through the configured qbXML mappings and sends it
' to a central destination through a pluggable transfer service. _Synchronize runs only when the
' file's last-write time is newer than the stored timestamp. It queries each mapping, either once
' or month by month, records the rows in the mapping database through a DBSynchronizer, and caches
' each mapping's DataSet by mapping name. _Transport loads the service named by ServiceType, then
' works through each mapping: it creates or validates the destination table, sends deletions and
' then uploads in consignments, and reuses the cached data or queries again. At the end it stores
' the file's write time. Each of these routines opens MappingDB and closes it before returning.
' _ClearCache resets the timestamp and empties the mapping tables so that everything is sent
' again.
Imports SydaRa.Text

Imports TorteTo.TransferInterface
Imports System.Xml.Serialization
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.Loaders
Imports SydaRa.DB.DBInspector.DBEntities
Imports SydaRa.DB.DBInspector
Imports TorteTo
Imports TorteTo.Library
''' <summary>
''' Implements all three server-user interfaces so that whichever service ServiceType selects can
''' read its own connection settings from this object through Initialize(Me). CheckSettings uses the
''' service's AppliesToServerUserInterface to decide which of these settings must be filled in.
''' </summary>
Public Class SynchronizeQuickBooks
    Inherits TorteTo.SynchronizeBase
    Implements TransferInterface.IHttpSynchServerUser, TransferInterface.IFtpServerUser, TransferInterface.IFileServerUser

    ''' <summary>
    ''' Backing fields for the web service settings. Their public properties carry XmlIgnore and
    ''' XmlSerializer skips private fields, so these values are not written when this object is
    ''' serialized to XML.
    ''' </summary>
    Private _WebServicePassword As String
    Private _WebServiceURL As String
    Private _WebServiceUserID As String
    ''' <summary>
    ''' FTP settings. Port, Server, StartingDirectory and Username are public read/write properties
    ''' and so are serialized. The password is reached only through a private property, which
    ''' XmlSerializer does not write. Port starts at 21, the standard FTP control port.
    ''' </summary>
    Private _FTPPassword As String = ""
    Private _FTPPort As Integer = 21
    Private _FTPServer As String = ""
    Private _FTPStartingDirectory As String = ""
    Private _FTPUsername As String = ""
    ''' <summary>
    ''' Directory for a file-based service, exposed both as this public field and through the
    ''' SaveToDirectory property.
    ''' </summary>
    Public _SaveXMLToDirectory As String = ""
    ''' <summary>
    ''' The XmlElement attribute lets XmlSerializer write and read the untyped ArrayList entries as
    ''' QbXmlMapping elements. _Synchronize, _Transport and _ClearCache each walk this list in
    ''' order.
    ''' </summary>
    <XmlElement(GetType(QbXmlMapping))> _
    Public Mappings As New ArrayList
    ''' <summary>
    ''' Set from the file's LastWriteTime at the end of _Transport. _Synchronize does nothing unless
    ''' the file is newer than this value, and _ClearCache resets it to the DateTime default so the
    ''' next synchronize runs.
    ''' </summary>
    Public WhenQuickBooksCompanyFileLastChanged As DateTime
    Public PathToQuickBooksFile As String
    ''' <summary>
    ''' Query results keyed by mapping Name, filled by _Synchronize and read by _Transport so that
    ''' QuickBooks need not be queried twice. The shown code removes an entry only when _Synchronize
    ''' is aborted while handling that mapping.
    ''' </summary>
    <XmlIgnore()> Private CachedQuickBooksData As New Hashtable


    <Xml.Serialization.XmlIgnore()> _
    Public Property WebServicePassword() As String Implements TorteTo.TransferInterface.IHttpSynchServerUser.WebServicePassword
        Get
            Return _WebServicePassword
        End Get
        Set(ByVal Value As String)
            _WebServicePassword = Value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> _
 Public Property WebServiceURL() As String Implements TorteTo.TransferInterface.IHttpSynchServerUser.WebServiceURL
        Get
            Return _WebServiceURL
        End Get
        Set(ByVal Value As String)
            _WebServiceURL = Value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> _
    Public Property WebServiceUserID() As String Implements TorteTo.TransferInterface.IHttpSynchServerUser.WebServiceUserID
        Get
            Return _WebServiceUserID
        End Get
        Set(ByVal Value As String)
            _WebServiceUserID = Value
        End Set
    End Property

    ''' <summary>
    ''' Private, so the password is reachable only as IFtpServerUser.Password, and XmlSerializer,
    ''' which handles only public members, does not persist it.
    ''' </summary>
    Private Property FTPPassword() As String Implements TorteTo.TransferInterface.IFtpServerUser.Password
        Get
            Return _FTPPassword
        End Get
        Set(ByVal Value As String)
            _FTPPassword = Value
        End Set
    End Property

    Public Property Port() As Integer Implements TransferInterface.IFtpServerUser.Port
        Get
            Return _FTPPort
        End Get
        Set(ByVal Value As Integer)
            _FTPPort = Value
        End Set
    End Property

    Public Property Server() As String Implements TransferInterface.IFtpServerUser.Server
        Get
            Return _FTPServer
        End Get
        Set(ByVal Value As String)
            _FTPServer = Value
        End Set
    End Property

    Public Property StartingDirectory() As String Implements TransferInterface.IFtpServerUser.StartingDirectory
        Get
            Return _FTPStartingDirectory
        End Get
        Set(ByVal Value As String)
            _FTPStartingDirectory = Value
        End Set
    End Property

    Public Property Username() As String Implements TransferInterface.IFtpServerUser.Username
        Get
            Return _FTPUsername
        End Get
        Set(ByVal Value As String)
            _FTPUsername = Value
        End Set
    End Property

    Public Property SaveToDirectory() As String Implements IFileServerUser.SaveToDirectory
        Get
            Return _SaveXMLToDirectory
        End Get
        Set(ByVal Value As String)
            _SaveXMLToDirectory = Value
        End Set
    End Property

    ''' <summary>
    ''' Declared WithEvents so that DBSynch_StatusChanged relays this synchronizer's status
    ''' messages. Only the instance created in _Synchronize is assigned here, so the local
    ''' DBSynchronizer in _Transport is not relayed.
    ''' </summary>
    Private WithEvents DBSynch As DBSynchronizer

    ''' <summary>
    ''' Builds the mapping tables in MappingDB for this object's mappings through MappingLoader. A
    ''' failure is only traced, and the Finally calls CloseConnection whether or not the open
    ''' succeeded.
    ''' </summary>
    Private Sub CreateMappingDatabaseStructure()
        Try
            Dim a As New MappingLoader
            MappingDB.OpenConnection()
            a.CreateMappingsInDatabase(MappingDB, Me)

            System.Diagnostics.Trace.WriteLine("The transport data structure is valid")
        Catch ex As Exception
            Trace.WriteLine("The transport data may not have been reloaded: " & ex.Message, "error")
        Finally
            MappingDB.CloseConnection()
        End Try
    End Sub

    Public Overrides ReadOnly Property SynchName() As String
        Get
            Return "Quick Books"
        End Get
    End Property

    Public Overrides ReadOnly Property SynchDescription() As String
        Get
            Return "Transfers data from a specified QuickBooks accounting file"
        End Get
    End Property

    ''' <summary>
    ''' Returns a new SettingsControl tied to this instance through SynchToEdit.
    ''' </summary>
    Public Overrides Function GetSettingsControl() As SettingsControlBase
        Dim a As New SettingsControl
        a.SynchToEdit = Me
        Return a
    End Function

    ''' <summary>
    ''' Checks the file path, the mapping count and the service type in turn, appending one message
    ''' to oSB for each problem found, and returns the collected text.
    ''' </summary>
    Public Overrides Function CheckSettings() As String
        Dim oSB As New StringBuilder(vbCrLf, 100, True)
        If PathToQuickBooksFile = "" Then
            oSB.Append("Please enter a path to your QuickBooks company file")
        Else
            Try
                ' Any exception while testing the path is swallowed and adds no message.
                If Not System.IO.File.Exists(PathToQuickBooksFile) Then oSB.Append("The specified QuickBooks company file does not exist")
            Catch ex As Exception
            End Try
        End If
        If Mappings.Count = 0 Then oSB.Append("You have not specified any data to transfer")
        If ServiceType = "" Then
            oSB.Append("Please specify how you would like to transfer this information")
        Else
            Dim a As TorteTo.TransferInterface.ServiceTypes.IDBSynchServer
            ' Service types are matched on their full type name, ignoring case, and the first
            ' match wins.
            For Each oService As Object In SynchronizeBase.GetAllServiceTypes()
                If oService.GetType.FullName.ToLower = ServiceType.ToLower Then
                    a = CType(oService, TorteTo.TransferInterface.ServiceTypes.IDBSynchServer)
                    Exit For
                End If
            Next
            ' An unknown service type returns at once. The per-interface checks below are skipped,
            ' but messages already appended are kept.
            If a Is Nothing Then
                Trace.WriteLine("This synchronization has an unrecognised service type '" & ServiceType & "'. Please ensure that all required assemblies have been installed", "error")
                oSB.Append("This synchronization has an unrecognised service type '" & ServiceType & "'. Please ensure that all required assemblies have been installed")
                Return oSB.ToString
            End If
            ' The service's AppliesToServerUserInterface is compared with each interface's full
            ' type name. Only the one setting that kind of transfer needs is required: the FTP
            ' server, the URL, or the save directory.
            If a.AppliesToServerUserInterface = GetType(TransferInterface.IFtpServerUser).ToString Then
                If CType(Me, TransferInterface.IFtpServerUser).Server = "" Then oSB.Append("Please specify an FTP server")
            ElseIf a.AppliesToServerUserInterface = GetType(TransferInterface.IHttpSynchServerUser).ToString Then
                If CType(Me, TransferInterface.IHttpSynchServerUser).WebServiceURL = "" Then oSB.Append("Please specify the URL to transfer to")
            ElseIf a.AppliesToServerUserInterface = GetType(TransferInterface.IFileServerUser).ToString Then
                If CType(Me, TransferInterface.IFileServerUser).SaveToDirectory = "" Then oSB.Append("Please specify the directory to save your XML to")
            End If
        End If
        Return oSB.ToString
    End Function

    Protected Overrides Sub _Dispose()
    End Sub

    Protected Overrides Sub _Synchronize()
        If PathToQuickBooksFile = "" Then
            Trace.WriteLine("Please specify the path to your QuickBooks Company File", "error")
            Exit Sub
        End If
        Dim oQuickBooksFileInfo As System.IO.FileInfo
        Try
            ' FileInfo's constructor throws on a malformed path. The empty Catch leaves
            ' oQuickBooksFileInfo as Nothing, which the next check reports as a missing file.
            oQuickBooksFileInfo = New System.IO.FileInfo(PathToQuickBooksFile)
        Catch
        End Try
        If oQuickBooksFileInfo Is Nothing OrElse Not oQuickBooksFileInfo.Exists Then
            Trace.WriteLine("The QuickBooks Company File specified at " & PathToQuickBooksFile & " does not exist", "error")
            Exit Sub
        End If
        'Check that the Company file has changed
        If oQuickBooksFileInfo.LastWriteTime <= WhenQuickBooksCompanyFileLastChanged Then
            ' Example: if the file was last written at 10:00 and the last transport stored 10:00,
            ' the <= test holds and nothing is queried; a write at 10:05 lets the run go on. Only
            ' _Transport advances the timestamp, so repeated synchronizes before a transport all
            ' run.
            System.Diagnostics.Trace.WriteLine("The QuickBooks company file has not changed since the last synchronization (" & WhenQuickBooksCompanyFileLastChanged.ToString("d MMM yyyy hh:mm:ss tt") & ")")
            Exit Sub
        End If
        ' A fresh synchronizer is made for each run. Assigning it to the WithEvents field hooks
        ' its StatusChanged event to DBSynch_StatusChanged.
        DBSynch = New DBSynchronizer

        'Open a transport database connection
        Try
            Status = "Opening database connection"
            MappingDB.OpenConnection()
            DBSynch.MappingDB = MappingDB
        Catch ex As Exception
            Trace.WriteLine("Could not open database connections: " & ex.ToString, "error")
            Exit Sub
        End Try

        'Go through each mapped table and transport the new data
        Try
            For Each oMapping As QbXmlMapping In Mappings
                ' Exit Sub inside this Try still runs the Finally, so MappingDB is closed on
                ' abort.
                If AbortRequested Then Exit Sub
                ' Processes queued Windows Forms messages on this thread between mappings.
                System.Windows.Forms.Application.DoEvents()
                ' Runs before any table of this mapping is synchronized. The later call with False
                ' is the only place the shown code reverses it.
                DBSynch.ResetTableToDeleted(oMapping.TableName, True)
                'Retreive the data on the QuickBooks
                Dim d As DataSet = SynchronizeMapping(oMapping)
                ' A mapping that gave no table was not read, so its flags are cleared as an aborted scan's
                ' would be, and no deletes are sent for it.
                If d.Tables.Count = 0 Then DBSynch.ResetTableToDeleted(oMapping.TableName, False)
                'Update the log
                Dim iMonthCounter As Integer = 0
                ' Each table is the result of one request, one per month for a monthly mapping,
                ' and the tables are labelled Batch #1, #2 and so on in order.
                For Each qbtable As DataTable In d.Tables
                    If AbortRequested Then Exit For
                    iMonthCounter += 1
                    If qbtable IsNot Nothing Then
                        DBSynch.SynchronizeTable(qbtable, oMapping.TableName, oMapping.PrimaryKeys, "Batch #" & iMonthCounter)
                    End If
                Next
                ' A mapping is cached only if no abort was seen after its tables were handled, so
                ' _Transport never reuses a partial result. A dropped entry makes _Transport query
                ' QuickBooks again.
                If AbortRequested Then
                    'Clear the cache of this mapping
                    If CachedQuickBooksData.Contains(oMapping.Name) Then CachedQuickBooksData.Remove(oMapping.Name)
                Else
                    'Cache the data for later transportation
                    CachedQuickBooksData(oMapping.Name) = d
                End If
            Next
        Catch ex As Exception
            ' An exception ends the whole pass. Mappings after the failing one are not
            ' synchronized and keep their earlier cache entries.
            Trace.WriteLine("The transport may have failed: " & ex.ToString, "error")

        Finally
            MappingDB.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Returns a DataSet with one table per successful request. When QueryMonthlyFrom is unset
    ''' there is a single request; otherwise there is one per calendar month, from
    ''' QueryMonthlyFrom's month through the current month. Failed requests add no table, so an
    ''' empty DataSet means nothing was read.
    ''' </summary>
    Private Function SynchronizeMapping(ByVal Mapping As QbXmlMapping) As DataSet
        Dim oReturn As New DataSet
        ' Comparing with Nothing tests for the type's default value, meaning no monthly start was
        ' set.
        If Mapping.QueryMonthlyFrom = Nothing Then
            Dim oSingleTable As DataTable = SynchronizeMappingRequest(Mapping)
            If oSingleTable IsNot Nothing Then oReturn.Tables.Add(oSingleTable)
            Return oReturn
        End If

        'Repeatedly query QuickBooks to retreive data by month

        Dim strOriginalRequest As String = Mapping.RequestXML
        ' The mapping object itself is rewritten for each month. The originals are kept so that
        ' the Finally restores them after an exception, an abort or normal completion.
        Dim strOriginalMappingName As String = Mapping.Name
        Try
            ' The empty placeholder elements must appear exactly as written, because they are
            ' found and replaced by plain string matching.
            If strOriginalRequest.IndexOf("<FromReportDate></FromReportDate>") = -1 Then Throw New Exception("Mappings which utilize the recurring date request feature must have an element '<FromReportDate></FromReportDate>'")
            If strOriginalRequest.IndexOf("<ToReportDate></ToReportDate>") = -1 Then Throw New Exception("Mappings which utilize the recurring date request feature must have an element '<ToReportDate></ToReportDate>'")
            ' The start is snapped to the 1st of QueryMonthlyFrom's month. The loop runs while
            ' that 1st lies before Now, so the current, partial month is included.
            Dim iMonth As New DateTime(Mapping.QueryMonthlyFrom.Year, Mapping.QueryMonthlyFrom.Month, 1)
            While iMonth < Now
                If AbortRequested Then Exit While
                ' The last day of the month is one month on, less a day. For example, a month
                ' starting on the 1st of April ends on the 30th, and February ends on the 28th or
                ' 29th.
                Dim iNextMonth As DateTime = iMonth.AddMonths(1).AddDays(-1)
                'To avoid problems, change the query date to a monthly cycle
                Mapping.RequestXML = strOriginalRequest.Replace("<FromReportDate></FromReportDate>", "<FromReportDate>" & iMonth.ToString("yyyy-MM-dd") & "</FromReportDate>").Replace("<ToReportDate></ToReportDate>", "<ToReportDate>" & iNextMonth.ToString("yyyy-MM-dd") & "</ToReportDate>")
                ' The month is appended to Name so that Status and the trace messages name it.
                ' Name is restored straight afterwards, so cache keys and later log lines use the
                ' original name.
                Mapping.Name = strOriginalMappingName & " " & iMonth.ToString("MMMM yyyy")
                Dim oTable As DataTable = SynchronizeMappingRequest(Mapping)
                Mapping.Name = strOriginalMappingName
                If oTable IsNot Nothing Then oReturn.Tables.Add(oTable)
                iMonth = iMonth.AddMonths(1)
            End While
        Finally
            Mapping.RequestXML = strOriginalRequest
            Mapping.Name = strOriginalMappingName
        End Try

        Return oReturn
    End Function

    ''' <summary>
    ''' Sends the mapping's request through RequestQuickBooksData and loads the XML reply into a
    ''' DataSet. It returns only the table named QuickBooksTable, renamed to the mapping's TableName
    ''' and filtered if Where is set. It returns Nothing through Exit Function when the request
    ''' fails, the table is missing or the filter is rejected, and callers skip a Nothing result.
    ''' </summary>
    Private Function SynchronizeMappingRequest(ByVal Mapping As QbXmlMapping) As DataTable
        Dim oXR As System.Xml.XmlTextReader
        Dim oSR As System.IO.StringReader
        Status = "Querying " & Mapping.Name
        Trace.WriteLine("Querying " & Mapping.Name)
        Dim oDset As New DataSet
        Try

            oSR = New System.IO.StringReader(Mapping.RequestQuickBooksData(Me.PathToQuickBooksFile))
            oXR = New System.Xml.XmlTextReader(oSR)
            ' With no resolver, the reader does not fetch external entities or DTDs referenced by
            ' the reply.
            oXR.XmlResolver = Nothing
            oDset.ReadXml(oXR)
        Catch ex As Exception
            Trace.WriteLine("The QuickBooks request failed (" & ex.Message & ")", "error")
            Exit Function
        Finally
            ' Both readers are closed whether or not the parse succeeded.
            If oSR IsNot Nothing Then oSR.Close()
            If oXR IsNot Nothing Then oXR.Close()
        End Try
        If Not oDset.Tables.Contains(Mapping.QuickBooksTable) Then
            Trace.WriteLine("The QuickBooks response does not contain information pertaining to table '" & Mapping.QuickBooksTable & "'", "error")
            Exit Function
        End If
        ' Constraints and relations are cleared first, because DataTableCollection.Remove refuses
        ' a table that a relation or foreign-key constraint still refers to.
        For i As Integer = oDset.Tables.Count - 1 To 0 Step -1 'Remove contraints on tables
            oDset.Tables(i).Constraints.Clear()
        Next
        Dim oTable As DataTable = oDset.Tables(Mapping.QuickBooksTable)
        oDset.Relations.Clear()
        ' The table is detached because a DataTable can belong to only one DataSet, and the caller
        ' adds it to its own.
        oDset.Tables.Remove(oTable)
        oDset.Dispose()
        oTable.TableName = Mapping.TableName
        If Mapping.Where <> "" Then
            Try
                ' The returned table holds only the rows that pass the filter: a view's filter
                ' would not hold once the table is added to the caller's DataSet.
                oTable.DefaultView.RowFilter = Mapping.Where
                ' Where uses DataView RowFilter syntax. For example, a Where of "Balance > 0"
                ' keeps only rows whose Balance column is positive, and a malformed expression
                ' throws here.
                oTable = oTable.DefaultView.ToTable()
            Catch ex As Exception
                Trace.WriteLine("The filter '" & Mapping.Where & "' could not be applied to the QuickBooks response: " & ex.Message, "error")
                Exit Function
            End Try
        End If
        Return oTable
    End Function

    ''' <summary>
    ''' Sends each mapping's data to the destination service. For each mapping it validates the
    ''' table structure, uploads pending deletions, then uploads new or changed rows in
    ''' consignments, and finally records the company file's write time.
    ''' </summary>
    Protected Overrides Sub _Transport()
        Dim dteStarted As DateTime = Now
        ' BatchSize is handed to the DBSynchronizer below. A value of zero or less is rejected
        ' before any connection is opened.
        If BatchSize < 1 Then
            Trace.WriteLine("Please specify a consignment size in your settings", "error")
            Exit Sub
        End If
        Dim DBSynchronizer As New DBSynchronizer

        'Open a transport database connection
        Try
            Status = "Opening database connections"
            MappingDB.OpenConnection()
            DBSynchronizer.MappingDB = MappingDB
            DBSynchronizer.BatchSize = BatchSize
        Catch ex As Exception
            Trace.WriteLine("Could not connect to database: " & ex.Message, "error")
            Exit Sub
        End Try

        ' Each early exit from here up to the main Try closes MappingDB itself, because the
        ' Finally that normally does so comes later.
        If ServiceType = "" Then
            Trace.WriteLine("Please specify a service type in your settings", "error")
            MappingDB.CloseConnection()
            Exit Sub
        End If
        'Load the service that will be used to send the transport
        Dim DBSynchService As TorteTo.TransferInterface.ServiceTypes.IDBSynchServer
        Try
            For Each oService As Object In SynchronizeBase.GetAllServiceTypes()
                If oService.GetType.FullName.ToLower = ServiceType.ToLower Then
                    DBSynchService = CType(oService, TorteTo.TransferInterface.ServiceTypes.IDBSynchServer)
                    Exit For
                End If
            Next

        Catch ex As Exception
            Trace.WriteLine("An instance of the specified service '" & ServiceType & "' could not be created: " & ex.Message, "error")
            MappingDB.CloseConnection()
            Exit Sub
        End Try
        If DBSynchService Is Nothing Then
            Trace.WriteLine("This synchronization has an unrecognised service type '" & ServiceType & "'. Please ensure that all required assemblies have been installed", "error")
            MappingDB.CloseConnection()
            Exit Sub
        End If
        'Create a connection to the central server
        Try
            Status = "Connecting to central server"
            ' The service receives this object and reads from it whichever server-user interface
            ' settings it needs.
            DBSynchService.Initialize(Me)
        Catch ex As Exception
            Trace.WriteLine("The central server could not be contacted: " & ex.ToString, "error")
            MappingDB.CloseConnection()
            Exit Sub
        End Try

        'Go through each mapped table and transport the new data
        Try

            For Each oMap As QbXmlMapping In Mappings
                ' Exit Sub still runs the outer Finally, which closes the database and disposes
                ' the service, but it skips the timestamp update and the timing message.
                If AbortRequested Then Exit Sub
                Dim bCreatedDBStructure As Boolean = False
                System.Windows.Forms.Application.DoEvents()
                Try
                    'Create the structure of the destination database
                    Dim oColumns As ArrayList = oMap.Columns
                    ' The index advances only when a column is kept, so RemoveAt does not skip the
                    ' next column. Each kept column's PrimaryKey flag is set by a case-insensitive
                    ' name match against oMap.PrimaryKeys.
                    Dim x As Integer = 0
                    While x < oColumns.Count
                        Dim oColumn As Column = oColumns.Item(x)
                        Dim strColumnName As String = oColumn.Name(False).ToLower
                        Dim bColumnExists As Boolean = False
                        For Each oLocalColumn As Column In oMap.Columns
                            If oLocalColumn.Name(False).ToLower = strColumnName Then
                                bColumnExists = True
                                Exit For
                            End If
                        Next
                        If Not bColumnExists Then
                            oColumns.RemoveAt(x)
                        Else
                            Dim bColumnIsPrimaryKey As Boolean = False
                            For Each oLocalColumn As Column In oMap.PrimaryKeys
                                If oLocalColumn.Name(False).ToLower = strColumnName Then
                                    bColumnIsPrimaryKey = True
                                    Exit For
                                End If
                            Next
                            oColumn.PrimaryKey = bColumnIsPrimaryKey
                            x += 1
                        End If
                    End While
                    ' A failed result leaves bCreatedDBStructure False, so this mapping's
                    ' deletions and uploads are skipped while later mappings still run.
                    Dim oReturn As SydaRaDBSynchInterface.DBSynchServer.SynchReturn = DBSynchService.CreateDatabaseStructure(oMap.TableName, oColumns)
                    If Not oReturn.Success Then
                        Trace.WriteLine(oReturn.Message, "error")
                        Exit Try
                    Else
                        If oReturn.Message <> "" Then Trace.WriteLine(oReturn.Message)
                        bCreatedDBStructure = True
                    End If
                Catch ex As Exception
                    ' The rethrown exception reaches the outer Catch and ends the transport for
                    ' all remaining mappings.
                    Throw New Exception("The structure of the destination database could not be validated (" & ex.ToString & ")")
                End Try

                If bCreatedDBStructure Then
                    Try
                        ' Deletions for a table are always sent before its uploads.
                        Dim DRecordsForDeletion As DataSet = DBSynchronizer.GetRecordsForDeletion(oMap.TableName)

                        ' Only the first table's row count decides whether any deletion work is
                        ' done.
                        If DRecordsForDeletion.Tables.Count > 0 AndAlso DRecordsForDeletion.Tables(0).Rows.Count > 0 Then
                            Status = "Synchronizing deleted records for " + oMap.TableName
                            If DRecordsForDeletion.Tables.Count = 1 Then 'The verbose logging
                                Trace.WriteLine("Synchronizing deleted records for " & oMap.TableName, "info")
                            ElseIf DRecordsForDeletion.Tables.Count > 1 Then
                                Trace.WriteLine("Synchronizing " & DRecordsForDeletion.Tables.Count & " consignments of deleted records for " + oMap.TableName, "info")
                            End If
                            Dim intOriginalBatchCount As Integer = DRecordsForDeletion.Tables.Count
                            Dim intDeletionBatchCounter As Integer = 0
                            ' Consignments are taken from the last table back to the first, so
                            ' removing each one from DRecordsForDeletion does not shift those
                            ' still to visit. The counter still numbers them from 1 for the log.
                            For x As Integer = DRecordsForDeletion.Tables.Count - 1 To 0 Step -1
                                If AbortRequested Then Exit For
                                intDeletionBatchCounter += 1
                                Dim oTableForDeletion As DataTable = DRecordsForDeletion.Tables(x)

                                If oTableForDeletion.Rows.Count > 0 Then
                                    DRecordsForDeletion.Tables.Remove(oTableForDeletion)
                                    oTableForDeletion.TableName = oMap.TableName
                                    Dim d As New DataSet
                                    d.Tables.Add(oTableForDeletion)
                                    ' RemoveFromMappingTable runs only after a successful delete.
                                    ' A recoverable failure moves on to the next consignment, and
                                    ' a non-recoverable one stops this table's deletions.
                                    Dim oReturn As SydaRaDBSynchInterface.DBSynchServer.SynchReturn = DBSynchService.DeleteRecords(d, oMap.PrimaryKeys)
                                    If oReturn.Success Then
                                        Trace.WriteLine("Consignment (" & intDeletionBatchCounter & "/" & intOriginalBatchCount & ") " & oReturn.Message)
                                        DBSynchronizer.RemoveFromMappingTable(oTableForDeletion, oMap.PrimaryKeys)
                                    Else
                                        Trace.WriteLine("Consignment (" & intDeletionBatchCounter & "/" & intOriginalBatchCount & ") " & oReturn.Message, "error")
                                        If oReturn.IsNonRecoverableServerError Then Exit For
                                    End If
                                    ' VB's / gives a Double, and assigning it to an Integer rounds
                                    ' half to even. For example, 1 of 3 consignments gives 33.3,
                                    ' stored as 33, and 2 of 3 gives 66.7, stored as 67.
                                    Dim intPercentage As Integer = intDeletionBatchCounter / intOriginalBatchCount * 100
                                    Status = "Clearing " & oMap.TableName & " (" & intPercentage.ToString("0") & "%)"
                                End If
                            Next
                            If intDeletionBatchCounter > 0 Then
                                Trace.WriteLine(oMap.TableName & " cleared", "info")
                            End If
                        End If
                    Catch ex As Exception
                        Trace.WriteLine("Could not clear '" & oMap.TableName & "': " & ex.Message, "error")
                    End Try
                    Try
                        Dim dsTransportTable As DataSet
                        Status = "Querying QuickBooks (" & oMap.TableName & ")"
                        ' Reuses what _Synchronize cached. With no entry, for example after it
                        ' skipped an unchanged file or was aborted, QuickBooks is queried now.
                        If Not CachedQuickBooksData.Contains(oMap.Name) Then
                            dsTransportTable = SynchronizeMapping(oMap)
                        Else
                            dsTransportTable = CachedQuickBooksData.Item(oMap.Name)
                        End If
                        Dim intTableCounter As Integer = 0
                        For Each oDTable As DataTable In dsTransportTable.Tables
                            intTableCounter += 1
                            If AbortRequested Then Exit For
                            Dim dsBigTable As DataSet
                            ' Returns the rows to send as one or more consignment tables, which
                            ' the loop below sends from the last table back to the first.
                            dsBigTable = DBSynchronizer.GetRecordsForUpload(oDTable, oMap.TableName, oMap.PrimaryKeys, oMap.Fields)
                            If dsTransportTable.Tables.Count = 1 Then
                                If dsBigTable.Tables.Count = 1 Then
                                    Trace.WriteLine("Transporting " & oMap.Name, "info") 'The verbose logging
                                ElseIf dsBigTable.Tables.Count > 1 Then
                                    Trace.WriteLine("Transporting " & dsBigTable.Tables.Count & " consignments of " & oMap.Name, "info")
                                End If
                            Else
                                If dsBigTable.Tables.Count = 1 Then
                                    Trace.WriteLine("Transporting " & oMap.Name & " #" & intTableCounter, "info") 'The verbose logging
                                ElseIf dsBigTable.Tables.Count > 1 Then
                                    Trace.WriteLine("Transporting " & dsBigTable.Tables.Count & " consignments of " & oMap.Name & " #" & intTableCounter, "info")
                                End If
                            End If
                            Dim oSmallTable As DataTable = Nothing
                            Dim intOriginalBatchCount As Integer = dsBigTable.Tables.Count
                            Dim intTableBatchCounter As Integer = 0
                            For x As Integer = intOriginalBatchCount - 1 To 0 Step -1
                                If AbortRequested Then Exit For
                                intTableBatchCounter += 1
                                oSmallTable = dsBigTable.Tables(x)
                                If oSmallTable.Rows.Count > 0 Then
                                    dsBigTable.Tables.Remove(oSmallTable)
                                    oSmallTable.TableName = oMap.TableName
                                    Dim d As New DataSet
                                    d.Tables.Add(oSmallTable)
                                    ' The upload label joins the mapping name, the source table
                                    ' number and the consignment number; for example,
                                    ' Customers_Table2_Batch3 is the third consignment of the
                                    ' second table.
                                    Dim oReturn As SydaRaDBSynchInterface.DBSynchServer.SynchReturn = DBSynchService.UploadTable(d, oMap.Name & "_Table" & intTableCounter & "_Batch" & intTableBatchCounter)
                                    If oReturn.Success Then
                                        Trace.WriteLine("Consignment (" & intTableBatchCounter & "/" & intOriginalBatchCount & ") " & oReturn.Message)
                                        ' Rows are marked as synchronized only after the server
                                        ' accepts the consignment. A non-recoverable error stops
                                        ' the rest of this source table's consignments.
                                        DBSynchronizer.MarkAsSynchronized(oSmallTable, oMap.PrimaryKeys)
                                    Else
                                        Trace.WriteLine("Consignment (" & intTableBatchCounter & "/" & intOriginalBatchCount & ") " & oReturn.Message, "error")
                                        If oReturn.IsNonRecoverableServerError Then Exit For
                                    End If
                                    Dim intPercentage As Integer = intTableBatchCounter / intOriginalBatchCount * 100
                                    If dsTransportTable.Tables.Count = 1 Then
                                        Status = "Transporting " & oMap.Name & " (" & intPercentage.ToString("0") & "%)"
                                    Else
                                        Status = "Transporting " & oMap.Name & " #" & intTableCounter & " (" & intPercentage.ToString("0") & "%)"
                                    End If
                                End If

                            Next
                        Next
                    Catch ex As Exception
                        Trace.WriteLine("Could not transport '" & oMap.TableName & "': " & ex.Message, "error")
                    End Try
                End If
            Next

            ' Failures inside a mapping are caught per mapping, so the timestamp advances even
            ' when some mappings failed. Only an exception reaching the outer Catch, or an abort
            ' seen at the start of a mapping, leaves it unchanged. Once it advances, the next
            ' _Synchronize skips until the file is written again.
            Dim oQuickBooksFileInfo As New System.IO.FileInfo(PathToQuickBooksFile)
            If oQuickBooksFileInfo IsNot Nothing AndAlso oQuickBooksFileInfo.Exists Then
                WhenQuickBooksCompanyFileLastChanged = oQuickBooksFileInfo.LastWriteTime
            End If
        Catch ex As Exception
            Trace.WriteLine("Transport failed: " & ex.ToString, "error")
        Finally
            MappingDB.CloseConnection()
            If DBSynchService IsNot Nothing Then DBSynchService.Dispose()
        End Try


        ' DateDiff counts whole seconds. Under 60 seconds the count is shown, 60 to 119 reads as
        ' one minute, and longer runs round up; for example, 125 seconds gives Ceiling(2.08),
        ' which is 3 minutes.
        Dim iSeconds As Long = DateDiff(DateInterval.Second, dteStarted, Now)
        If iSeconds < 60 Then
            Trace.WriteLine("Transport complete (" & iSeconds & " seconds)")
        ElseIf iSeconds < 120 Then
            Trace.WriteLine("Transport complete (one minute)")
        Else
            Trace.WriteLine("Transport complete (" & SydaRa.Conversion.ToInteger(Math.Ceiling(iSeconds / 60)) & " minutes)")
        End If
    End Sub
    ''' <summary>
    ''' Resets the timestamp first, so the next synchronize reruns even if the database cannot be
    ''' opened. It then deletes every row of each mapping's table in turn and moves past any table
    ''' that fails.
    ''' </summary>
    Protected Overrides Sub _ClearCache()
        WhenQuickBooksCompanyFileLastChanged = Nothing
        Try
            MappingDB.OpenConnection()
        Catch ex As Exception
            Trace.WriteLine("Could not open database connection: " & ex.ToString)
            Exit Sub
        End Try
        Try
            For Each oMap As QbXmlMapping In Mappings
                System.Windows.Forms.Application.DoEvents()
                Trace.WriteLine("Clearing " & oMap.TableName)
                Try
                    ' The table name comes from the mapping settings and is passed through
                    ' MappingDB.FormatTableName before it is placed in the SQL text.
                    MappingDB.RunSQL("delete from " & MappingDB.FormatTableName(oMap.TableName, ""))
                Catch ex As Exception
                    Trace.WriteLine("Could not clear '" & oMap.TableName & "': " & ex.Message, "error")
                End Try
            Next
            Trace.WriteLine("Your transport log has been cleared and the data will re-synchronize upon the next transport")
        Catch ex As Exception
            Trace.WriteLine("Could not clear transport log: " & ex.ToString, "error")
        Finally
            MappingDB.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Creates the mapping tables in MappingDB that _Synchronize, _Transport and _ClearCache work
    ''' on.
    ''' </summary>
    Public Overrides Sub Initialize()
        CreateMappingDatabaseStructure()
    End Sub

    ''' <summary>
    ''' Copies status text from the synchronizer created in _Synchronize into this object's Status.
    ''' </summary>
    Private Sub DBSynch_StatusChanged(ByVal Msg As String) Handles DBSynch.StatusChanged
        Status = Msg 'Sends a status change event
    End Sub


    Public Password As String

End Class
