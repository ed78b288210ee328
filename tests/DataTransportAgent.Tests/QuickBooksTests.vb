Imports QuickBooksSynchLibrary.SynchronizeQuickBooks
Imports SydaRa.DB.DBInspector.DBEntities
Imports Xunit

''' <summary>
''' The QuickBooks transport on the request-processor stand-in: the company file is an XML store of
''' records, and the rows go to XML files on disk.
''' </summary>
Public Class QuickBooksTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own root folder. Dispose
    ''' deletes the folder.
    ''' </summary>
    Private ReadOnly Root As String = IO.Path.Combine(IO.Path.GetTempPath, "dta-qb-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly CompanyFile As String = IO.Path.Combine(Root, "Company.qbw")
    Private ReadOnly OutFolder As String = IO.Path.Combine(Root, "out")
    ''' <summary>
    ''' The transport's storage folder. The change log SynchMappings.mdb that LoggedCustomers reads
    ''' is kept here.
    ''' </summary>
    Private ReadOnly SynchFolder As String = IO.Path.Combine(Root, "Synchs", "1")

    Private Const CUSTOMER_QUERY As String = "<?xml version=""1.0""?><?qbxml version=""2.0""?><QBXML><QBXMLMsgsRq onError=""stopOnError""><CustomerQueryRq requestID=""1"" /></QBXMLMsgsRq></QBXML>"

    Public Sub New()
        IO.Directory.CreateDirectory(SynchFolder)
        IO.Directory.CreateDirectory(IO.Path.Combine(Root, "data"))
        ' The data folder and an empty file with this name are created before any transport is
        ' made.
        IO.File.WriteAllBytes(IO.Path.Combine(Root, "data", "DBSynchMappings_Empty.mdb"), New Byte() {})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Errors while deleting are ignored, so cleanup cannot fail a test that has already
            ' passed.
            IO.Directory.Delete(Root, True)
        Catch
        End Try
    End Sub

    ''' <summary>Writes the company file with the given records and sets its write time.</summary>
    Private Sub WriteCompany(ByVal WhenChanged As Date, ByVal ParamArray Records() As String)
        IO.File.WriteAllText(CompanyFile, "<QBCompany>" & String.Join("", Records) & "</QBCompany>")
        ' The write time is set explicitly, because an unchanged write time makes the transport
        ' skip the run, as AnUnchangedCompanyFileSkipsTheRun shows.
        IO.File.SetLastWriteTime(CompanyFile, WhenChanged)
    End Sub

    Private Shared Function Customer(ByVal ListID As String, ByVal Name As String) As String
        ' Name is inserted without XML escaping, so the names used here contain no markup
        ' characters.
        Return "<Customer><ListID>" & ListID & "</ListID><Name>" & Name & "</Name></Customer>"
    End Function

    Private Shared Function NewMapping(ByVal Name As String, ByVal RequestXML As String, ByVal QuickBooksTable As String, ByVal Key As String) As QbXmlMapping
        Dim M As New QbXmlMapping
        M.Name = Name
        M.RequestXML = RequestXML
        M.QuickBooksTable = QuickBooksTable
        ' The key is added both as the primary key and as a text column.
        M.PrimaryKeys.Add(New Column(Key, ColumnTypes.dbText, True))
        M.Columns.Add(New Column(Key, ColumnTypes.dbText, True))
        Return M
    End Function

    Private Function NewSynch(ByVal ParamArray Mappings() As QbXmlMapping) As SynchronizeQuickBooks
        Dim S As New SynchronizeQuickBooks
        S.StorageFolderOnDiskOverride = SynchFolder
        S.PathToQuickBooksFile = CompanyFile
        S.ServiceType = GetType(TorteTo.TransferInterface.ServiceTypes.XMLFileToDisk).FullName
        S.SaveToDirectory = OutFolder
        ' A batch size of 100 puts every test's rows into the single file Batch1.
        S.BatchSize = 100
        S.Mappings.AddRange(Mappings)
        S.Initialize()
        Return S
    End Function

    ''' <summary>The values of one column of the rows in a file that the transport wrote, sorted.</summary>
    Private Function Sent(ByVal FileName As String, ByVal ColumnName As String) As String()
        Dim DS As New DataSet
        DS.ReadXml(IO.Path.Combine(OutFolder, FileName))
        Dim Values As New List(Of String)
        For Each R As DataRow In DS.Tables(0).Rows
            ' Sorting makes the comparisons independent of row order in the file.
            Values.Add(CStr(R(ColumnName)))
        Next
        Values.Sort()
        Return Values.ToArray
    End Function

    <Fact>
    Public Sub ACustomerMappingSendsEveryRowThenOnlyTheChangedAndTheRemovedOne()
        ' The first write is dated an hour back, so the second write, dated now, counts as a
        ' change.
        WriteCompany(Date.Now.AddHours(-1), Customer("C1", "Alpha"), Customer("C2", "Beta"), Customer("C3", "Gamma"))
        Dim S As SynchronizeQuickBooks = NewSynch(NewMapping("Customers", CUSTOMER_QUERY, "CustomerRet", "ListID"))
        S.SynchronizeAndUpdate()
        Assert.Equal({"Alpha", "Beta", "Gamma"}, Sent("Customers_Table1_Batch1.xml", "Name"))

        ' The first run's file is deleted, so the file of the same name after the next run holds
        ' only that run's rows.
        IO.File.Delete(IO.Path.Combine(OutFolder, "Customers_Table1_Batch1.xml"))
        ' C1 is unchanged, C2 is renamed and C3 is gone, so only Beta Ltd is expected as a row. C3
        ' leaves the change log, leaving C1 and C2.
        WriteCompany(Date.Now, Customer("C1", "Alpha"), Customer("C2", "Beta Ltd"))
        S.SynchronizeAndUpdate()
        Assert.Equal({"Beta Ltd"}, Sent("Customers_Table1_Batch1.xml", "Name"))
        ' The removed customer went to the service as a deletion, and so left the change log.
        Assert.Equal({"C1", "C2"}, LoggedCustomers())
    End Sub

    ''' <summary>The keys in the change log of the Customers mapping, sorted.</summary>
    Private Function LoggedCustomers() As String()
        Dim Log As New SydaRa.DB.MSAccess(IO.Path.Combine(SynchFolder, "SynchMappings.mdb"))
        Log.OpenConnection()
        Try
            Dim Keys As New List(Of String)
            ' The change-log table is QB_ followed by the mapping name, and each row holds the key
            ' column.
            For Each R As DataRow In Log.GetDT("select ListID from QB_Customers").Rows
                Keys.Add(CStr(R(0)))
            Next
            Keys.Sort()
            Return Keys.ToArray
        Finally
            Log.CloseConnection()
        End Try
    End Function

    <Fact>
    Public Sub ARunWhoseFilterIsRefusedSendsNoDeletes()
        ' The first write is two hours back and the second one hour back, so the second run sees a
        ' newer write time and is not skipped.
        WriteCompany(Date.Now.AddHours(-2), Customer("C1", "Alpha"), Customer("C2", "Beta"), Customer("C3", "Gamma"))
        Dim M As QbXmlMapping = NewMapping("Customers", CUSTOMER_QUERY, "CustomerRet", "ListID")
        Dim S As SynchronizeQuickBooks = NewSynch(M)
        S.SynchronizeAndUpdate()
        IO.File.Delete(IO.Path.Combine(OutFolder, "Customers_Table1_Batch1.xml"))

        ' QuickBooks fields arrive as text, so a numeric comparison is refused.
        M.Where = "Name >= 100"
        WriteCompany(Date.Now.AddHours(-1), Customer("C1", "Alpha"), Customer("C2", "Beta"), Customer("C3", "Gamma"))
        S.SynchronizeAndUpdate()
        ' No file is written and all three keys stay in the change log. A refused filter must not
        ' be read as every customer being removed.
        Assert.Empty(IO.Directory.GetFiles(OutFolder))
        Assert.Equal({"C1", "C2", "C3"}, LoggedCustomers())
    End Sub

    <Fact>
    Public Sub AMappingsFilterHoldsBackTheRowsItExcludes()
        WriteCompany(Date.Now.AddHours(-1), Customer("C1", "Alpha"), Customer("C2", "Beta"), Customer("C3", "Anvil"))
        Dim M As QbXmlMapping = NewMapping("Customers", CUSTOMER_QUERY, "CustomerRet", "ListID")
        ' With the * wildcard, Alpha and Anvil match and Beta is held back.
        M.Where = "Name LIKE 'A*'"
        NewSynch(M).SynchronizeAndUpdate()
        Assert.Equal({"Alpha", "Anvil"}, Sent("Customers_Table1_Batch1.xml", "Name"))
    End Sub

    <Fact>
    Public Sub AnUnchangedCompanyFileSkipsTheRun()
        Dim WhenChanged As Date = Date.Now.AddHours(-1)
        WriteCompany(WhenChanged, Customer("C1", "Alpha"))
        Dim S As SynchronizeQuickBooks = NewSynch(NewMapping("Customers", CUSTOMER_QUERY, "CustomerRet", "ListID"))
        S.SynchronizeAndUpdate()
        IO.File.Delete(IO.Path.Combine(OutFolder, "Customers_Table1_Batch1.xml"))

        ' The content changes but the write time stays: the company file counts as unchanged.
        WriteCompany(WhenChanged, Customer("C1", "Alpha Ltd"))
        S.SynchronizeAndUpdate()
        ' The content changed but the write time did not, so no new file is expected.
        Assert.False(IO.File.Exists(IO.Path.Combine(OutFolder, "Customers_Table1_Batch1.xml")))
    End Sub

    <Fact>
    Public Sub AMonthlyMappingRequestsEachMonthFromTheFirstOfTheStartMonth()
        Dim FirstMonth As New Date(Date.Today.Year, Date.Today.Month, 1)
        ' The start month is the month two months back. For example, in May FirstMonth becomes 1
        ' March.
        FirstMonth = FirstMonth.AddMonths(-2)
        Dim Invoice = Function(ID As String, D As Date) "<Invoice><TxnID>" & ID & "</TxnID><TxnDate>" & D.ToString("yyyy-MM-dd") & "</TxnDate></Invoice>"
        ' One invoice falls the day before the start month, two on its first and last days, one on
        ' the first of the next month and one on the first of this month.
        WriteCompany(Date.Now.AddHours(-1),
                     Invoice("Before", FirstMonth.AddDays(-1)), Invoice("First", FirstMonth),
                     Invoice("LastDay", FirstMonth.AddMonths(1).AddDays(-1)), Invoice("Second", FirstMonth.AddMonths(1)),
                     Invoice("ThisMonth", FirstMonth.AddMonths(2)))
        Dim M As QbXmlMapping = NewMapping("Invoices", "<QBXML><QBXMLMsgsRq onError=""stopOnError""><InvoiceQueryRq><ReportPeriod><FromReportDate></FromReportDate><ToReportDate></ToReportDate></ReportPeriod></InvoiceQueryRq></QBXMLMsgsRq></QBXML>", "InvoiceRet", "TxnID")
        ' The start date is the 15th, yet First on the 1st is expected to be included and Before
        ' is not. Requests must therefore start on the first day of the start month.
        M.QueryMonthlyFrom = FirstMonth.AddDays(14)
        NewSynch(M).SynchronizeAndUpdate()

        ' Each month becomes its own table, numbered from the start month: Table1 for March,
        ' Table2 for April and Table3 for this month, in the May example. Exactly three files
        ' means no other month was requested.
        Assert.Equal({"First", "LastDay"}, Sent("Invoices_Table1_Batch1.xml", "TxnID"))
        Assert.Equal({"Second"}, Sent("Invoices_Table2_Batch1.xml", "TxnID"))
        Assert.Equal({"ThisMonth"}, Sent("Invoices_Table3_Batch1.xml", "TxnID"))
        Assert.Equal(3, IO.Directory.GetFiles(OutFolder).Length)
        ' The request keeps its empty date elements for the next run.
        Assert.Contains("<FromReportDate></FromReportDate>", M.RequestXML)
    End Sub

    <Fact>
    Public Sub AFailedRequestIsTracedAndTheOtherMappingsStillGo()
        WriteCompany(Date.Now.AddHours(-1), Customer("C1", "Alpha"), Customer("C2", "Beta"))
        ' The CustomerQueryRq element is never closed, so this request XML is not well-formed.
        Dim Broken As QbXmlMapping = NewMapping("Broken", "<QBXML><QBXMLMsgsRq><CustomerQueryRq></QBXMLMsgsRq></QBXML>", "CustomerRet", "ListID")
        Dim Output As New IO.StringWriter
        Dim L As New TextWriterTraceListener(Output)
        Trace.Listeners.Add(L)
        Try
            NewSynch(Broken, NewMapping("Customers", CUSTOMER_QUERY, "CustomerRet", "ListID")).SynchronizeAndUpdate()
        Finally
            ' The listener is removed in Finally, so later tests do not write to this
            ' StringWriter.
            Trace.Listeners.Remove(L)
        End Try
        Assert.Contains("error: The QuickBooks request failed", Output.ToString)
        Assert.Equal({"Alpha", "Beta"}, Sent("Customers_Table1_Batch1.xml", "Name"))
        ' The broken mapping must produce no file while the valid mapping after it still sends its
        ' rows.
        Assert.False(IO.File.Exists(IO.Path.Combine(OutFolder, "Broken_Table1_Batch1.xml")))
    End Sub

    <Fact>
    Public Sub TheFormatterNamedByTheMappingRewritesTheResponse()
        WriteCompany(Date.Now, "<Customer><ListID>C1</ListID><BillAddress><City>Perth</City></BillAddress></Customer>")
        Dim M As QbXmlMapping = NewMapping("Customers", CUSTOMER_QUERY, "CustomerRet", "ListID")
        ' The formatter is chosen by this display name. It is expected to turn the nested
        ' BillAddress/City into a single BillAddress_City element.
        M.CustomFormatterClassName = "Flatten aggregates"
        ' RequestQuickBooksData is called directly on the mapping, so this checks the rewritten
        ' response without running a transport.
        Assert.Contains("<CustomerRet><ListID>C1</ListID><BillAddress_City>Perth</BillAddress_City></CustomerRet>", M.RequestQuickBooksData(CompanyFile))
    End Sub

    <Fact>
    Public Sub TheEditorsPreviewListsTheTablesOfTheResponse()
        WriteCompany(Date.Now, "<Customer><ListID>C1</ListID><Name>Alpha</Name><BillAddress><City>Perth</City></BillAddress></Customer>")
        Dim M As New QbXmlMapping
        M.RequestXML = CUSTOMER_QUERY
        Using F As New EditMappingForm(CompanyFile, M)
            F.Show()
            ' DoEvents lets the messages queued while showing the form run before its table list
            ' is read.
            Application.DoEvents()
            Dim Tables As ComboBox = CType(F.Controls.Find("DrpTables", True)(0), ComboBox)
            Dim Items As New List(Of String)
            For Each Item As String In Tables.Items
                Items.Add(Item)
            Next
            ' The list starts with a prompt entry, followed by the response's element names,
            ' including nested ones such as BillAddress.
            Assert.Equal("Please select...", Items(0))
            Assert.Contains("CustomerQueryRs", Items)
            Assert.Contains("CustomerRet", Items)
            Assert.Contains("BillAddress", Items)
            F.Close()
        End Using
    End Sub
End Class
