Imports System.IO
Imports DatabaseSynchLibrary.synchronizeDatabase
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.DBEntities
Imports TorteTo.TransferInterface.ServiceTypes
Imports Xunit

''' <summary>
''' The tests in this collection run one after another, because they share one PostgreSQL database,
''' the ODBCINI environment variable and the global Trace listeners. xUnit creates the fixture once
''' and disposes it after the last test.
''' </summary>
<CollectionDefinition("Database", DisableParallelization:=True)>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of DatabaseTempFolders)
End Class

Public Class DatabaseTempFolders
    Implements IDisposable
    ''' <summary>
    ''' Deletes every folder handed out by TempFolder during the collection's tests.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        DeleteTempFolders()
    End Sub
End Class

<Collection("Database")>
Public Class DatabaseTransportTests

    ''' <summary>
    ''' Each call opens a fresh ODBCDatabase. Reading PgConnectionString first makes sure the role,
    ''' the database and the odbc.ini are prepared.
    ''' </summary>
    Private Shared Function Source() As BaseDatabase
        Return New ODBCDatabase(PgConnectionString)
    End Function

    <Fact>
    Public Sub DsnTransportSendsTablesThenOnlyChangedAndDeletedRows()
        ' Table names are random, so repeated runs against the same database never collide.
        Dim People As String = NewPeopleTable("Ann", "Bob", "Cy")
        Dim Places As String = NewPeopleTable("Perth", "Rome")
        Dim Out As String = Path.Combine(NewTransportFolder(), "out")
        ' An empty field list maps every column, with id as the key.
        Dim S = NewDsnTransport(GetType(XMLFileToDisk), MappingOf(Source, People, "", "id"), MappingOf(Source, Places, "", "id"))
        S.SaveToDirectory = Out
        S.Initialize()

        ' On the first run nothing is logged yet, so every row of both tables goes out, one Batch1
        ' file per table.
        S.SynchronizeAndUpdate()
        Assert.Equal(3, RowCount(ReceivedFiles(Out, "*" & People & "_Batch1.xml")(0)))
        Assert.Equal(2, RowCount(ReceivedFiles(Out, "*" & Places & "_Batch1.xml")(0)))

        ' Removing the output folder leaves only the files of the next run to count.
        Directory.Delete(Out, True)
        PgExec("update " & People & " set name = ? where id = ?", "Bea", 2)
        PgExec("delete from " & People & " where id = ?", 3)
        S.SynchronizeAndUpdate()

        ' Single: Places did not change and sends nothing, and People sends one file holding only
        ' the updated row.
        Dim Sent As DataTable = ReceivedFiles(Out, "*.xml").Single().Tables(0)
        Assert.Equal(People, Sent.TableName)
        Assert.Equal("Bea", Sent.Rows.Cast(Of DataRow).Single()("name"))
        ' The deleted row has left the change log, so it is sent no more.
        Using Log As New MSAccess(Path.Combine(S.StorageFolderOnDiskOverride, "SynchMappings.mdb"))
            ' The change log had three People rows before the delete and now has two.
            Assert.Equal(2, CInt(Log.GetScalar("select count(*) from [" & People & "]")))
        End Using
        S.Dispose()
    End Sub

    <Fact>
    Public Sub ClearingTheLogAndChangingOnlyUnmappedColumnsFollowTheCrc()
        Dim People As String = NewPeopleTable("Ann", "Bob")
        Dim Out As String = Path.Combine(NewTransportFolder(), "out")
        ' Only the quoted columns id and name are mapped, so note stays outside the mapping.
        Dim S = NewDsnTransport(GetType(XMLFileToDisk), MappingOf(Source, People, """id"",""name""", "id"))
        S.SaveToDirectory = Out
        S.Initialize()
        S.SynchronizeAndUpdate()

        ' The CRC covers the mapped columns only: a change of "note" sends nothing.
        Directory.Delete(Out, True)
        PgExec("update " & People & " set note = ? where id = ?", "changed", 1)
        S.SynchronizeAndUpdate()
        ' The check passes whether no folder was made or the folder is empty.
        Assert.False(Directory.Exists(Out) AndAlso Directory.GetFiles(Out).Length > 0)

        ' Clearing the transport log sends every row again.
        S.ClearCache()
        ' After ClearCache both rows count as new and go out in one file.
        S.SynchronizeAndUpdate()
        Assert.Equal(2, RowCount(ReceivedFiles(Out, "*.xml").Single()))
        S.Dispose()
    End Sub

    <Fact>
    Public Sub ATableWhoseFilterFailsSendsNoDeletes()
        Dim People As String = NewPeopleTable("Ann", "Bob")
        Dim Mapping As DBMapping = MappingOf(Source, People, "", "id")
        Dim S = NewDsnTransport(GetType(XMLFileToDisk), Mapping)
        S.SaveToDirectory = Path.Combine(NewTransportFolder(), "out")
        S.Initialize()
        S.SynchronizeAndUpdate()

        ' The filter names a column that does not exist, so the source query for this table fails.
        Mapping.Where = "nosuchcolumn = 1"
        S.SynchronizeAndUpdate()
        Using Log As New MSAccess(Path.Combine(S.StorageFolderOnDiskOverride, "SynchMappings.mdb"))
            ' Both rows stay in the log; a failed read is not taken to mean the rows were deleted.
            Assert.Equal(2, CInt(Log.GetScalar("select count(*) from [" & People & "]")))
        End Using
        S.Dispose()
    End Sub

    <Fact>
    Public Sub BatchesSelectRowsByAllKeyColumns()
        Dim Table As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 10)
        ' The key spans two columns, so a batch must match on region and code together.
        PgExec("create table " & Table & " (region integer, code varchar(5), amount integer, primary key (region, code))")
        For Each R As Object() In {New Object() {1, "a", 10}, New Object() {1, "b", 11}, New Object() {2, "a", 20}, New Object() {2, "b", 21}, New Object() {3, "a", 30}}
            PgExec("insert into " & Table & " (region, code, amount) values (?, ?, ?)", R)
        Next
        Dim Out As String = Path.Combine(NewTransportFolder(), "out")
        Dim S = NewDsnTransport(GetType(XMLFileToDisk), MappingOf(Source, Table, "", "region", "code"))
        S.SaveToDirectory = Out
        ' This overrides the batch size of 20 set by NewDsnTransport.
        S.BatchSize = 2
        S.Initialize()
        S.SynchronizeAndUpdate()

        ' Five rows in batches of two: three consignments, the last one read is sent first.
        Dim Batches As List(Of DataSet) = ReceivedFiles(Out, "*.xml")
        Assert.Equal({1, 2, 2}, Batches.Select(Function(B) RowCount(B)).ToArray())
        Dim Keys = Batches.SelectMany(Function(B) B.Tables(0).Rows.Cast(Of DataRow)).Select(Function(R) R("region").ToString() & R("code").ToString()).OrderBy(Function(K) K).ToArray()
        ' Each key pair appears exactly once, so batching by both columns loses and repeats no
        ' row.
        Assert.Equal({"1a", "1b", "2a", "2b", "3a"}, Keys)
        S.Dispose()
    End Sub

    <Theory>
    <InlineData("XMLFile")>
    <InlineData("SynchHttpRequest")>
    <InlineData("SynchHttpGET")>
    <InlineData("DTAWebService")>
    Public Sub EachTransferServiceReceivesABatch(Service As String)
        Dim People As String = NewPeopleTable("Ann", "Bob")
        ' The service type is looked up by name in the transfer assembly; True makes a missing
        ' name throw.
        Dim ServiceType As Type = GetType(XMLFileToDisk).Assembly.GetType("TorteTo.TransferInterface.ServiceTypes." & Service, True)
        Dim S = NewDsnTransport(ServiceType, MappingOf(Source, People, "", "id"))
        ' The XMLFile service delivers over FTP; the other three post to the DTA server.
        Using Host As HostProcess = If(Service = "XMLFile", StartFtpServer(), StartDtaServer())
            If Service = "XMLFile" Then
                S.Server = "127.0.0.1"
                ' For the FTP host, Address holds only the port number.
                S.Port = CInt(Host.Address)
                S.Username = "u1"
                S.Password = "p1"
            Else
                S.WebServiceURL = Host.Address & "DBSynchServer.asmx"
                S.WebServiceUserID = "u1"
                S.WebServicePassword = "p1"
            End If
            S.Initialize()
            S.SynchronizeAndUpdate()

            ' Each receiver names its stored files in its own way, and the patterns pick out the
            ' upload or create files.
            Dim Received As List(Of DataSet) = ReceivedFiles(Host.Folder, If(Service = "XMLFile", "*.xml", If(Service = "DTAWebService", "*_upload_*.xml", "*_httpcreate_*.xml")))
            Dim Rows As DataTable = Received.Single().Tables(0)
            Assert.Equal(People, Rows.TableName)
            Assert.Equal({"Ann", "Bob"}, Rows.Rows.Cast(Of DataRow).Select(Function(R) R("name").ToString()).OrderBy(Function(N) N).ToArray())

            ' The HTTP and web service receivers are also told of a deleted row (over FTP it is not sent).
            If Service <> "XMLFile" Then
                PgExec("delete from " & People & " where id = ?", 1)
                S.SynchronizeAndUpdate()
                Dim Deleted As DataSet = ReceivedFiles(Host.Folder, If(Service = "DTAWebService", "*_delete_*.xml", "*_httpdelete_*.xml")).Single()
                ' The delete message carries only the key of the removed row, id 1, in a table
                ' named after People.
                Assert.Equal("1", Deleted.Tables(People).Rows.Cast(Of DataRow).Single()("id").ToString())
            End If
        End Using
        S.Dispose()
    End Sub

    <Fact>
    Public Sub ANonRecoverableServerErrorStopsTheRemainingBatches()
        Dim People As String = NewPeopleTable("Ann", "Bob", "Cy")
        Dim S = NewDsnTransport(GetType(DTAWebService), MappingOf(Source, People, "", "id"))
        S.BatchSize = 1
        ' The server option caps the rows it will store at one; with batches of one row, the
        ' second consignment overflows it.
        Using Host As HostProcess = StartDtaServer("--max-rows 1"), Traced As New TraceCapture
            S.WebServiceURL = Host.Address
            S.WebServiceUserID = "u1"
            S.WebServicePassword = "p1"
            S.Initialize()
            S.SynchronizeAndUpdate()

            ' The first batch is stored, the second is refused for good, the third is never sent.
            Assert.Single(Directory.GetFiles(Host.Folder, "*_upload_*.xml"))
            ' The trace names each consignment by its index and the total, here 2 of 3.
            Assert.True(Traced.Has("Consignment (2/3) The storage is full"))
            Assert.False(Traced.Has("Consignment (3/3)"))
        End Using
        S.Dispose()
    End Sub

    <Fact>
    Public Sub AnUnknownServiceTypeSendsNothing()
        Dim People As String = NewPeopleTable("Ann")
        Dim S = NewDsnTransport(GetType(XMLFileToDisk), MappingOf(Source, People, "", "id"))
        ' No type of this name exists, so no service can be created.
        S.ServiceType = "TorteTo.TransferInterface.ServiceTypes.CarrierPigeon"
        S.SaveToDirectory = Path.Combine(NewTransportFolder(), "out")
        S.Initialize()
        Using Traced As New TraceCapture
            S.SynchronizeAndUpdate()
            Assert.True(Traced.Has("unrecognised service type 'TorteTo.TransferInterface.ServiceTypes.CarrierPigeon'"))
        End Using
        ' Nothing was sent, so the output folder was never created.
        Assert.False(Directory.Exists(S.SaveToDirectory))
        S.Dispose()
    End Sub

    <Fact>
    Public Sub TheMappingWizardListsTheSourceTablesAndSavesTheChoice()
        Dim People As String = NewPeopleTable("Ann")
        Dim M As New DBMapping
        ' Show creates the form's controls, so they can be found and driven without a user.
        Using F As New EditDatabaseMappingForm(Source, M)
            F.Show()
            Dim Tables As ComboBox = CType(F.Controls.Find("DrpTables", True)(0), ComboBox)
            ' The table list is bound to rows whose "tablename" column holds each source table.
            Dim Names As List(Of String) = Tables.Items.Cast(Of DataRowView).Select(Function(R) R("tablename").ToString()).ToList()
            Assert.Contains(People, Names)

            ' Selecting the table fills the column list in table order.
            Tables.SelectedIndex = Names.IndexOf(People)
            Dim Columns As ListView = CType(F.Controls.Find("LstColumns", True)(0), ListView)
            Assert.Equal({"id", "name", "note"}, Columns.Items.Cast(Of ListViewItem).Select(Function(I) I.Text).ToArray())
            Columns.Items(1).Selected = True
            Dim Key As ComboBox = CType(F.Controls.Find("DrpPrimary1", True)(0), ComboBox)
            ' Index 1 of the first key list stands for "id" here, as the saved mapping shows.
            Key.SelectedIndex = 1
            CType(F.Controls.Find("BtnSave", True)(0), Button).PerformClick()

            Assert.True(F.MappingAdded)
        End Using
        Assert.Equal(People, M.TableName)
        Assert.Equal("id", CType(M.PrimaryKeys(0), Column).Name(False))
        ' The selected column comes first, followed by the key column the save adds.
        Assert.Equal({"name", "id"}, M.Columns.Cast(Of Column).Select(Function(C) C.Name(False)).ToArray())
    End Sub

End Class
