' Moves rows from a source database to a remote destination, using a local mapping database to
' track which rows have already been sent or deleted. A subclass supplies the source through
' CreateSourceDatabase, and the Mappings list names each table, its primary keys, fields and
' filter. _Transport checks each table's structure against the destination, sends pending
' deletions, then uploads changed rows in consignments, and marks each accepted consignment in the
' mapping database. _Synchronize only refreshes the mapping database from the source, and
' _ClearCache empties it so every row is sent again. Per-table results collect in
' NotificationMessage for the mail body and popup.
Imports SydaRa
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.DBEntities
Imports SydaRa.Text
Imports TorteTo
Imports TorteTo.TransferInterface
Imports SydaRa.Forms
Imports SydaRa.Data
Imports System.Xml.Serialization
Imports SydaRa.IO
Imports TorteTo.TransferInterface.ServiceTypes

Namespace synchronizeDatabase
    ''' <summary>
    ''' Transfers database data from any provided database
    ''' </summary>
    Public MustInherit Class SynchronizeDatabase
        Inherits SynchronizeBase
        Implements TransferInterface.IHttpSynchServerUser, _
        TransferInterface.IFtpServerUser, _
        TransferInterface.IFileServerUser

        ''' <summary>
        ''' WithEvents field used by _Synchronize; its StatusChanged events feed Status through
        ''' DBSynch_StatusChanged, and the AbortRequested setter forwards abort requests to it.
        ''' </summary>
        Private WithEvents DBSynch As New DBSynchronizer

        ''' <summary>
        ''' Rebuilt at the start of each _Synchronize and _Transport run, so it only holds results
        ''' of the latest run; it stays Nothing until the first run.
        ''' </summary>
        Private NotificationMessage As StringBuilder

        ''' <summary>
        ''' Filled lazily by CreateSourceDatabase through the SourceDB property and cleared by
        ''' ResetDatabaseConnection.
        ''' </summary>
        Protected _SourceDB As BaseDatabase


        Public SourceDBPassword As String = ""
        Public SourceDBUsername As String = ""


        ''' <summary>
        ''' Tells XmlSerializer that the untyped ArrayList holds DBMapping items, so the mappings
        ''' are written and read back as DBMapping elements with the rest of the settings.
        ''' </summary>
        <XmlElementAttribute(GetType(DBMapping))> _
        Public Mappings As New ArrayList

        ''' <summary>
        ''' Must assign _SourceDB; SourceDB returns whatever is in the field afterwards, so an
        ''' override that leaves it unset makes SourceDB return Nothing.
        ''' </summary>
        Protected MustOverride Sub CreateSourceDatabase()

        ''' <summary>
        ''' Returns the database that information is transferred from
        ''' </summary>
        Public ReadOnly Property SourceDB() As BaseDatabase
            Get
                ' Creation is deferred until first use, and runs again after
                ' ResetDatabaseConnection sets the field back to Nothing.
                If _SourceDB Is Nothing Then CreateSourceDatabase()
                Return _SourceDB
            End Get
        End Property

        Public Overrides Property AbortRequested() As Boolean
            Get
                Return _AbortRequested
            End Get
            Set(ByVal Value As Boolean)
                _AbortRequested = Value
                ' Keeps the event-wired synchronizer in step so a running _Synchronize can stop
                ' inside a table. _Transport uses its own local synchronizer and checks
                ' AbortRequested between tables and consignments instead.
                If Not DBSynch Is Nothing Then DBSynch.AbortRequested = _AbortRequested
            End Set
        End Property

        ''' <summary>
        ''' Called from Initialize to bring the mapping database tables into line with Mappings. Any
        ''' failure is only traced, so initialization carries on even if the tables could not be
        ''' created.
        ''' </summary>
        Private Sub CreateMappingDatabaseStructure()
            'If the column width has been increased to accomodate larger fields (like notes etc) or if new tables have been added, update the mapping database
            Try
                Dim MappingLoader As New MappingLoader
                MappingDB.OpenConnection()
                MappingLoader.CreateMappingsInDatabase(Me.MappingDB, Me)
                Trace.WriteLine("The transport data structure is valid")
            Catch ex As Exception
                Trace.WriteLine("The transport data may not have been loaded: " & ex.Message, "error")
            Finally
                ' Runs whether or not the creation succeeded, so the mapping connection is never
                ' left open by this method.
                Me.MappingDB.CloseConnection()
            End Try
        End Sub

        ''' <summary>
        ''' Subclasses override this to have the synchronizer trim primary key values when querying
        ''' the source; only _Transport passes it on, through DBSynch.TrimPrimaryKeyValue.
        ''' </summary>
        Protected Overridable ReadOnly Property TrimPrimaryKeyFieldsWhenQueryingSourceDatabase() As Boolean
            Get
                Return False
            End Get
        End Property

#Region "Dispose"
        Protected Overrides Sub _Dispose()
            If Not MappingDB Is Nothing Then Me.MappingDB.Dispose()
            ' Reading SourceDB goes through the property, so if no source database was created
            ' yet, CreateSourceDatabase runs here before Dispose is called.
            If Not SourceDB Is Nothing Then SourceDB.Dispose()
        End Sub
#End Region

#Region " SynchronizeBase Implementation "

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "Database"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Transfers data from a specified database via the provided connection string"
            End Get
        End Property

        ''' <summary>
        ''' Only prepares the mapping database structure; the source and destination are not
        ''' contacted here.
        ''' </summary>
        Public Overrides Sub Initialize()

            CreateMappingDatabaseStructure()

        End Sub

        Protected Overrides Sub _ClearCache()

            Try
                ' If the mapping database cannot be opened the method returns early, and the later
                ' Finally is never reached, so no CloseConnection is attempted.
                MappingDB.OpenConnection()

            Catch ex As Exception
                Trace.WriteLine("Could not open database connection: " & ex.ToString())
                Return
            End Try

            Try
                'Delete all synchronized information in the transport database


                For Each Mapping As DBMapping In Mappings
                    ' Lets the UI process messages between tables, because this loop runs on the
                    ' caller's thread.
                    Application.DoEvents()
                    Trace.WriteLine("Clearing " & Mapping.TableName)
                    Try
                        ' Deletes every row of the table's tracking data, so the next transport
                        ' treats all source rows as unsent. A failure on one table is traced and
                        ' the loop goes on to the next.
                        MappingDB.RunSQL("delete from " & MappingDB.FormatTableName(Mapping.TableName, ""))
                    Catch ex As Exception
                        Trace.WriteLine("Could not clear '" & Mapping.TableName & "': " & ex.Message, "error")
                    End Try
                Next

                Trace.WriteLine("Your transport log has been cleared and the data will re-synchronize upon the next transport")

            Catch ex As Exception
                Trace.WriteLine("Could not clear transport log: " & ex.ToString(), "error")
            Finally
                MappingDB.CloseConnection()
            End Try


        End Sub

        Protected Overrides Sub _Synchronize()
            ' Fresh notification buffer for this run; _Synchronize never appends to it, so after
            ' this run the notification holds no table results.
            NotificationMessage = New StringBuilder("<br>", 100, True)
            Try
                Status = "Opening database connections"
                Me.MappingDB.OpenConnection()
                ' If the source fails to open, the catch below closes the mapping connection that
                ' may already be open.
                Me.SourceDB.OpenConnection()
                DBSynch.MappingDB = Me.MappingDB
                DBSynch.SourceDB = Me.SourceDB
            Catch ex As Exception
                Trace.WriteLine("Could not open database connections: " & ex.ToString(), "error")
                Me.MappingDB.CloseConnection()
                Return
            End Try


            Try


                For Each Mapping As DBMapping In Mappings
                    ' Returning inside the Try still runs the Finally, so both connections are
                    ' closed on abort.
                    If AbortRequested Then Return
                    Application.DoEvents()
                    Try
                        Status = "Synchronizing " & Mapping.TableName
                        ' Brings the mapping database up to date for one table, limited by the
                        ' mapping's Where filter. An exception here is traced and only skips this
                        ' table.
                        DBSynch.SynchronizeTable(Mapping.TableName, Mapping.PrimaryKeys, Mapping.Fields, Mapping.Where)
                    Catch ex As Exception
                        Trace.WriteLine("Could not transport table '" & Mapping.TableName & "': " & ex.ToString(), "error")
                    End Try
                Next

            Catch ex As Exception
                Trace.WriteLine("The transport may have failed: " & ex.ToString(), "error")
            Finally
                Me.MappingDB.CloseConnection()
                Me.SourceDB.CloseConnection()
            End Try

        End Sub

        Protected Overrides Sub _Transport()
            NotificationMessage = New StringBuilder("<br>", 100, True)
            Dim TimeStarted As Date = Now()

            ' A batch size below one stops the run before any connection is opened.
            If Me.BatchSize < 1 Then
                Trace.WriteLine("Please specify a consignment size in your settings", "error")
                Return
            End If

            ' Local instance that shadows the WithEvents field, so its StatusChanged events do not
            ' reach DBSynch_StatusChanged and the AbortRequested setter does not reach it either.
            Dim DBSynch As New DBSynchronizer

            Try
                Status = "Opening database connections"
                Me.MappingDB.OpenConnection()
                Me.SourceDB.OpenConnection()
                DBSynch.MappingDB = Me.MappingDB
                DBSynch.SourceDB = Me.SourceDB
                ' BatchSize sets how many rows go in each consignment table returned by
                ' GetRecordsForUpload and GetRecordsForDeletion.
                DBSynch.BatchSize = Me.BatchSize
                DBSynch.TrimPrimaryKeyValue = Me.TrimPrimaryKeyFieldsWhenQueryingSourceDatabase
            Catch ex As Exception
                Trace.WriteLine("Could not connect to database: " & ex.Message, "error")
                Me.MappingDB.CloseConnection()
                Return
            End Try


            If Me.ServiceType = "" Then
                Trace.WriteLine("Please specify a service type in your settings", "error")
                Me.MappingDB.CloseConnection()
                Me.SourceDB.CloseConnection()
                Return
            End If

            Dim DBSynchServer As ServiceTypes.IDBSynchServer = Nothing
            Try
                ' Picks the service whose full type name matches ServiceType, ignoring case;
                ' CheckCommonSettings uses the same lookup. If the match does not implement
                ' IDBSynchServer, DirectCast throws and the catch below ends the run.
                For Each obj As Object In TorteTo.SynchronizeBase.GetAllServiceTypes
                    If obj.GetType.FullName.ToLower = Me.ServiceType.ToLower Then
                        DBSynchServer = DirectCast(obj, ServiceTypes.IDBSynchServer)
                        Exit For
                    End If
                Next

            Catch ex As Exception
                Trace.WriteLine("An instance of the specified service '" & ServiceType & "' could not be created: " & ex.Message, "error")
                Me.MappingDB.CloseConnection()
                Me.SourceDB.CloseConnection()
                Return

            End Try

            If DBSynchServer Is Nothing Then
                Trace.WriteLine("This synchronization has an unrecognised service type '" & ServiceType & "'. Please ensure that all required assemblies have been installed", "error")
                Me.MappingDB.CloseConnection()
                Me.SourceDB.CloseConnection()
                Return
            End If

            Try
                Status = "Connecting to central server"
                ' Passes this object so the service can read the connection settings it needs
                ' through IHttpSynchServerUser, IFtpServerUser or IFileServerUser.
                DBSynchServer.Initialize(Me)
            Catch ex As Exception
                Trace.WriteLine("The destination server could not be contacted: " & ex.Message, "error")
                Me.MappingDB.CloseConnection()
                Me.SourceDB.CloseConnection()
                DBSynchServer.Dispose()
                Return
            End Try


            Try
                For Each Mapping As DBMapping In Mappings
                    Dim MessageBuilder As New StringBuilder("<br>", 100, True) 'Whether to send an email notification to the administrator (not much point if nothing happens)
                    ' Return inside the Try still runs the Finally, closing both databases and
                    ' disposing the service.
                    If AbortRequested Then Return
                    Dim GoClear As Boolean = False
                    Application.DoEvents()
                    Try
                        'Check if the table structure has changed. Do not waste time/app resources if this is the case (assuming multiple tables)
                        'THE DESTINATION CHECKS THE TABLE STRUCTURE

                        'Make sure this datatable has the same set of columns as the mapping table
                        Dim Columns As ArrayList = DBSynch.GetTableStructure(Mapping.TableName, Mapping.Columns)
                        'Sync all the columns, to see if the structure has changed
                        Dim i2 As Integer = 0
                        ' The index only moves forward when a column is kept, because RemoveAt
                        ' shifts the next column into the same slot. For source columns a, b, c
                        ' with a mapping of a and c: a is kept (i2 becomes 1), b is removed and c
                        ' moves to index 1, c is kept (i2 becomes 2) and the loop ends.
                        While i2 < Columns.Count

                            Dim objNewColumn As DBInspector.DBEntities.Column = Columns.Item(i2)

                            ' Names are compared in lower case, so a column whose name differs
                            ' only in letter case still matches the mapping.
                            Dim NewName As String = objNewColumn.Name(False).ToLower

                            'Remove columns that have been removed from the source database (as it's NOT included in the table mapping any more)
                            Dim ExistsInMapping As Boolean = False
                            For Each objPrevColumn As Column In Mapping.Columns
                                If objPrevColumn.Name(False).ToLower = NewName Then
                                    ExistsInMapping = True
                                    Exit For
                                End If
                            Next

                            If ExistsInMapping = False Then
                                'The column has been removed - get rid of it!
                                Columns.RemoveAt(i2)

                            Else
                                'Also, if the primary keys have changed.... Hmm. Should be a definite indication that the table structure has changed anyway
                                Dim ExistsInPrimaryKeys As Boolean = False
                                For Each objPrimaryKey As Column In Mapping.PrimaryKeys
                                    If objPrimaryKey.Name(False).ToLower = NewName Then
                                        ExistsInPrimaryKeys = True
                                        Exit For
                                    End If
                                Next
                                ' The flag on the outgoing column is set from the mapping's
                                ' primary keys, not from the source schema, so the destination
                                ' receives the mapping's key definition.
                                objNewColumn.PrimaryKey = ExistsInPrimaryKeys
                                i2 += 1

                            End If

                        End While

                        ' The destination checks or creates the table from the filtered column
                        ' list; deletions and uploads for this table only run if it reports
                        ' success.
                        Dim Synch As SydaRaDBSynchInterface.DBSynchServer.SynchReturn = DBSynchServer.CreateDatabaseStructure(Mapping.TableName, Columns)

                        If Synch.Success = False Then
                            'The database structure has NOT ben verified. Abort until the program is updated
                            Trace.WriteLine(Synch.Message, "error")
                            MessageBuilder.Append("The destination structure is not valid")
                            GoClear = False
                        Else
                            If Synch.Message <> "" Then Trace.WriteLine(Synch.Message)
                            GoClear = True 'Clear it
                        End If

                    Catch ex As Exception
                        ' Rethrowing leaves this mapping's Try, so the outer catch traces it and
                        ' no further tables are processed in this run.
                        Throw New Exception("The structure of the destination database could not be validated (" & ex.ToString() & ")")

                    End Try

                    If GoClear Then
                        Try
                            Dim ds As DataSet = DBSynch.GetRecordsForDeletion(Mapping.TableName)
                            ' Nothing happens for this table when the synchronizer returns no
                            ' consignment tables or an empty first table.
                            If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                                Status = "Synchronizing deleted records for " & Mapping.TableName

                                If ds.Tables.Count = 1 Then
                                    Trace.WriteLine("Synchronizing deleted records for " & Mapping.TableName, "info")
                                ElseIf ds.Tables.Count > 1 Then
                                    Trace.WriteLine("Synchronizing " & ds.Tables.Count & " consignments of deleted records for " & Mapping.TableName, "info")
                                End If

                                Dim ConsignmentCount As Integer = ds.Tables.Count
                                Dim ConsignmentCounter As Integer = 0
                                Dim SynchronizedCounter As Integer = 0

                                ' Walks the consignments from last to first so that removing the
                                ' current table from ds leaves the indexes still to be visited
                                ' unchanged.
                                For ConsignmentID As Integer = ConsignmentCount - 1 To 0 Step -1
                                    If AbortRequested Then Exit For
                                    ConsignmentCounter += 1
                                    Dim Consignment As DataTable = ds.Tables(ConsignmentID)
                                    ' Counts the rows of every consignment reached, whether or not
                                    ' the server accepts it, so the notification reports attempted
                                    ' deletions.
                                    SynchronizedCounter += Consignment.Rows.Count
                                    If Consignment.Rows.Count > 0 Then

                                        'Don't re-transport the deleted record again!
                                        ds.Tables.Remove(Consignment)

                                        ' Renamed to the mapping's table name so the destination
                                        ' can tell which table the rows belong to.
                                        Consignment.TableName = Mapping.TableName

                                        Dim tempDS As New DataSet
                                        tempDS.Tables.Add(Consignment)

                                        Dim SynchReturn As SydaRaDBSynchInterface.DBSynchServer.SynchReturn = DBSynchServer.DeleteRecords(tempDS, Mapping.PrimaryKeys)
                                        If SynchReturn.Success Then
                                            Trace.WriteLine("Consignment (" & ConsignmentCounter & "/" & ConsignmentCount & ") " & SynchReturn.Message)
                                            ' The tracking rows are removed only after the server
                                            ' confirms, so a rejected consignment stays pending
                                            ' and is sent again in a later transport.
                                            DBSynch.RemoveFromMappingTable(Consignment, Mapping.PrimaryKeys)
                                        Else
                                            Trace.WriteLine("Consignment (" & ConsignmentCounter & "/" & ConsignmentCount & ") " & SynchReturn.Message, "error")
                                            If SynchReturn.IsNonRecoverableServerError Then
                                                ' A non-recoverable server error stops the remaining
                                                ' deletions for this table only; uploads for the
                                                ' table still follow.
                                                Exit For
                                            End If
                                        End If

                                        ' With three consignments, the first gives 1/3 × 100 =
                                        ' 33.3, which CInt rounds to 33, and the second gives
                                        ' 66.7, rounded to 67.
                                        Dim Percent As Integer = CInt(ConsignmentCounter / CDbl(ConsignmentCount) * 100)
                                        Status = "Clearing " & Mapping.TableName & " (" & Percent.ToString("0") & "%)"

                                    End If
                                Next

                                If ConsignmentCounter > 0 Then
                                    Trace.WriteLine(Mapping.TableName & " cleared", "info")
                                End If

                                If SynchronizedCounter = 1 Then
                                    MessageBuilder.Append("One record was deleted")
                                ElseIf SynchronizedCounter > 1 Then
                                    MessageBuilder.Append(SynchronizedCounter & " records were deleted")
                                End If


                            End If

                        Catch ex As Exception
                            ' A failure while sending deletions is traced, and the table's uploads
                            ' are still attempted.
                            Trace.WriteLine("Could not clear '" & Mapping.TableName & "': " & ex.Message, "error")
                        End Try

                        Try
                            Status = "Transporting " & Mapping.TableName
                            ' Returns the rows not yet sent, split into consignments of at most
                            ' BatchSize rows.
                            Dim ds As DataSet = DBSynch.GetRecordsForUpload(Mapping.TableName, Mapping.PrimaryKeys, Mapping.Fields)

                            If ds.Tables.Count = 1 Then
                                Trace.WriteLine("Transporting " & Mapping.TableName, "info")
                            ElseIf ds.Tables.Count > 1 Then
                                Trace.WriteLine("Transporting " & ds.Tables.Count & " consignments of " & Mapping.TableName, "info")
                            End If

                            Dim ConsignmentCount As Integer = ds.Tables.Count
                            Dim SynchronizedCounter As Integer = 0
                            Dim ConsignmentCounter As Integer = 0
                            ' Same backward walk as for deletions, so removed consignments do not
                            ' shift the ones still to be sent.
                            For ConsignmentID As Integer = ConsignmentCount - 1 To 0 Step -1
                                If AbortRequested Then Exit For
                                ConsignmentCounter += 1
                                Dim Consignment As DataTable = ds.Tables(ConsignmentID)
                                ' Counts rows of each consignment reached, including ones the
                                ' server rejects.
                                SynchronizedCounter += Consignment.Rows.Count
                                If Consignment.Rows.Count > 0 Then

                                    'Don't re-transport the same records again!
                                    ds.Tables.Remove(Consignment)

                                    Consignment.TableName = Mapping.TableName

                                    Dim tempDS As New DataSet
                                    tempDS.Tables.Add(Consignment)

                                    ' The name passed to the service includes the table and the
                                    ' consignment counter. The first consignment sent, which is
                                    ' the last table in ds, becomes for example
                                    ' DataTransportAgentUpload_Orders_Batch1.
                                    Dim SynchReturn As SydaRaDBSynchInterface.DBSynchServer.SynchReturn = DBSynchServer.UploadTable(tempDS, "DataTransportAgentUpload_" & Mapping.TableName & "_Batch" & ConsignmentCounter)
                                    If SynchReturn.Success Then
                                        Trace.WriteLine("Consignment (" & ConsignmentCounter & "/" & ConsignmentCount & ") " & SynchReturn.Message)
                                        ' Marking happens only after a successful upload, so
                                        ' rejected rows remain pending for the next transport.
                                        DBSynch.MarkAsSynchronized(Consignment, Mapping.PrimaryKeys)
                                    Else
                                        Trace.WriteLine("Consignment (" & ConsignmentCounter & "/" & ConsignmentCount & ") " & SynchReturn.Message, "error")
                                        If SynchReturn.IsNonRecoverableServerError Then
                                            ' Stops further uploads for this table only; the outer
                                            ' loop still moves on to the next mapping.
                                            Exit For
                                        End If
                                    End If

                                    Dim Percent As Integer = CInt(ConsignmentCounter / CDbl(ConsignmentCount) * 100)
                                    Status = "Transporting " & Mapping.TableName & " (" & Percent.ToString("0") & "%)"

                                End If
                            Next

                            If SynchronizedCounter = 1 Then
                                MessageBuilder.Append("One record was synchronized")
                            ElseIf SynchronizedCounter > 1 Then
                                MessageBuilder.Append(SynchronizedCounter & " records were synchronized")
                            End If

                        Catch ex As Exception
                            Trace.WriteLine("Could not transport '" & Mapping.TableName & "': " & ex.Message, "error")
                        End Try
                    End If

                    ' A table section is only added to the notification when a deletion count,
                    ' upload count or structure error was appended.
                    If MessageBuilder.Length > 0 Then
                        NotificationMessage.Append("<b>" & Mapping.TableName & "</b><br>" & MessageBuilder.ToString & "<br>")
                    End If
                Next

            Catch ex As Exception
                Trace.WriteLine("Transport failed: " & ex.ToString(), "error")

            Finally
                Me.MappingDB.CloseConnection()
                Me.SourceDB.CloseConnection()

                ' DBSynchServer can only be Nothing here if the code changes; every path that
                ' reaches this point has found and initialized a service.
                If Not DBSynchServer Is Nothing Then DBSynchServer.Dispose()

            End Try

            ' Under 60 seconds the exact seconds are shown, from 60 to 119 it reads one minute,
            ' and from there the minutes are rounded up. For example, 125 seconds gives 125 / 60 =
            ' 2.08, which becomes 3 minutes.
            Dim Seconds As Long = DateDiff(DateInterval.Second, TimeStarted, Now())
            If Seconds < 60 Then
                Trace.WriteLine("Transport complete (" & Seconds & " seconds)")
            ElseIf Seconds < 120 Then
                Trace.WriteLine("Transport complete (one minute)")
            Else
                Trace.WriteLine("Transport complete (" & SydaRa.Conversion.ToInteger(System.Math.Ceiling(Seconds / 60)) & " minutes)")
            End If

        End Sub

#End Region

#Region "Concrete Functions"

        'Checks that everything that needs to be set is set
        Protected Function CheckCommonSettings() As String
            ' Gathers messages for each missing or invalid setting; an empty result means the
            ' settings can be used.
            Dim Requirements As New StringBuilder(vbCrLf, 100, True)

            ' Changes the setting itself: a batch size below one becomes 20 instead of being
            ' reported. A size of exactly 500 is accepted, and 501 or more adds a message.
            If Me.BatchSize < 1 Then Me.BatchSize = 20
            If Me.BatchSize > 500 Then Requirements.Append("The batch size must be less than 500")

            ' At least one schedule is needed, either a daily time or a positive polling interval.
            If Me.PollDaily = Date.MinValue AndAlso Me.PollInterval < 1 Then
                Requirements.Append("Please specify a daily upload time or polling interval")
            End If

            If Me.ServiceType = "" Then
                Requirements.Append("Please specify how you would like to transfer this information")
            Else
                Dim DBSynchServer As ServiceTypes.IDBSynchServer = Nothing
                For Each obj As Object In SynchronizeBase.GetAllServiceTypes
                    If obj.GetType.FullName.ToLower = Me.ServiceType.ToLower Then
                        DBSynchServer = DirectCast(obj, ServiceTypes.IDBSynchServer)
                        Exit For
                    End If
                Next
                If DBSynchServer Is Nothing Then
                    Trace.WriteLine("This synchronization has an unrecognised service type '" & Me.ServiceType & "'. Please ensure that all required assemblies have been installed", "error")
                    ' Leaving here returns Nothing rather than the messages gathered so far, and
                    ' the problem is only traced.
                    Exit Function

                Else
                    ' The service names which user interface it needs as a type name string. Only
                    ' that interface's required setting is checked, and any other value adds no
                    ' message.
                    Select Case DBSynchServer.AppliesToServerUserInterface
                        Case GetType(TransferInterface.IFtpServerUser).ToString
                            If CType(Me, TransferInterface.IFtpServerUser).Server = "" Then
                                Requirements.Append("Please specify an FTP server")
                            End If
                        Case GetType(TransferInterface.IHttpSynchServerUser).ToString
                            If CType(Me, TransferInterface.IHttpSynchServerUser).WebServiceURL = "" Then
                                Requirements.Append("Please specify the URL to transfer to")
                            End If
                        Case GetType(TransferInterface.IFileServerUser).ToString
                            If CType(Me, TransferInterface.IFileServerUser).SaveToDirectory = "" Then
                                Requirements.Append("Please specify the directory to save the XML to")
                            End If


                    End Select


                End If
            End If

            Return Requirements.ToString

        End Function

        ''' <summary>
        ''' The next read of SourceDB calls CreateSourceDatabase again, so a changed connection
        ''' setting takes effect. The old database object is not disposed here.
        ''' </summary>
        Public Sub ResetDatabaseConnection()
            _SourceDB = Nothing
        End Sub

        ''' <summary>
        ''' Relays progress messages from the WithEvents synchronizer, which only _Synchronize uses.
        ''' </summary>
        Private Sub DBSynch_StatusChanged(ByVal Msg As String) Handles DBSynch.StatusChanged
            Status = Msg
        End Sub

#End Region

#Region " IDBSynchServerUser Members "

        Public Property WebServicePassword() As String Implements TransferInterface.IHttpSynchServerUser.WebServicePassword
            Get
                Return _WebServicePassword
            End Get
            Set(ByVal Value As String)
                _WebServicePassword = Value
            End Set
        End Property
        Private _WebServicePassword As String

        Public Property WebServiceURL() As String Implements TransferInterface.IHttpSynchServerUser.WebServiceURL
            Get
                Return _WebServiceURL
            End Get
            Set(ByVal Value As String)
                _WebServiceURL = Value
            End Set
        End Property
        Private _WebServiceURL As String


        Public Property WebServiceUserID() As String Implements TransferInterface.IHttpSynchServerUser.WebServiceUserID
            Get
                Return _WebServiceUserID
            End Get
            Set(ByVal Value As String)
                _WebServiceUserID = Value
            End Set
        End Property
        Private _WebServiceUserID As String

#End Region

#Region " IFtpServerUser Members "

        Private _FTPPassword As String = ""
        Property Password() As String Implements TransferInterface.IFtpServerUser.Password
            Get
                Return _FTPPassword
            End Get
            Set(ByVal Value As String)
                _FTPPassword = Value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 21, the standard FTP control port.
        ''' </summary>
        Private _FTPPort As Integer = 21
        Property Port() As Integer Implements TransferInterface.IFtpServerUser.Port
            Get
                Return _FTPPort
            End Get
            Set(ByVal Value As Integer)
                _FTPPort = Value
            End Set
        End Property

        Private _FTPServer As String = ""
        Property Server() As String Implements TransferInterface.IFtpServerUser.Server
            Get
                Return _FTPServer
            End Get
            Set(ByVal Value As String)
                _FTPServer = Value
            End Set
        End Property

        Private _FTPStartingDirectory As String = ""
        Property StartingDirectory() As String Implements TransferInterface.IFtpServerUser.StartingDirectory
            Get
                Return _FTPStartingDirectory
            End Get
            Set(ByVal Value As String)
                _FTPStartingDirectory = Value
            End Set
        End Property

        Private _FTPUsername As String = ""
        Property Username() As String Implements TransferInterface.IFtpServerUser.Username
            Get
                Return _FTPUsername
            End Get
            Set(ByVal Value As String)
                _FTPUsername = Value
            End Set
        End Property
#End Region

#Region " IFileServerUser Members "

        ''' <summary>
        ''' Public field backing SaveToDirectory, so it can be set directly without going through
        ''' the property.
        ''' </summary>
        Public _SaveXMLToDirectory As String = ""
        Public Property SaveToDirectory() As String Implements TransferInterface.IFileServerUser.SaveToDirectory
            Get
                Return _SaveXMLToDirectory
            End Get
            Set(ByVal Value As String)
                _SaveXMLToDirectory = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Adds the latest run's table results to the notification mail; nothing is added before
        ''' the first run.
        ''' </summary>
        Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
            If Not NotificationMessage Is Nothing Then
                Msg.Body &= NotificationMessage.ToString
            End If
        End Sub


        Public Overrides Function GetHtmlForPopup() As String
            ' Returns Nothing until a run has created the notification buffer.
            If NotificationMessage Is Nothing Then Return Nothing
            Return NotificationMessage.ToString
        End Function

    End Class


End Namespace
