Imports System.Data.Odbc
Imports System.IO
Imports TorteTo
Imports TorteTo.TransferInterface.ServiceTypes
Imports WelleNor
Imports Xunit

''' <summary>
''' Part 008 (WelleNorSynchLibrary). The MYOB side runs on the PostgreSQL test database of
''' DatabaseTestHosts: each test makes a schema of its own with the Cards, Items and
''' Import_Item_Sales tables of the MYOB ODBC driver. The BRITEVIA side is SQL Server and does not run
''' here, so the invoices are filled as Invoice.Load fills them.
''' </summary>
<Collection("Database")>
Public Class WelleNorTests

    ''' <summary>
    ''' A new schema with the MYOB tables; the connection string puts it first on the search path.
    ''' </summary>
    Private Shared Function NewMyob() As String
        ' Ten hex characters of a GUID make each schema name unique, and the letter prefix keeps
        ' it a valid identifier.
        Dim Schema As String = "myob_" & Guid.NewGuid().ToString("N").Substring(0, 10)
        PgExec("create schema " & Schema)
        PgExec("create table " & Schema & ".Cards (CardRecordID serial, LastName varchar(50))")
        PgExec("create table " & Schema & ".Items (ItemNumber varchar(30), ItemIsSold char(1))")
        PgExec("create table " & Schema & ".Import_Item_Sales (CoLastName varchar(50), AddressLine1 varchar(255), AddressLine2 varchar(255), " &
               "AddressLine3 varchar(255), AddressLine4 varchar(255), InvoiceNumber varchar(20), SaleDate varchar(10), CustomersNumber varchar(20), " &
               "Comment varchar(255), Memo varchar(255), DeliveryStatus char(1), FreightAmount numeric(12,2), FreightTaxCode varchar(3), " &
               "FreightGSTAmount numeric(12,2), SaleStatus char(1), PaymentIsDue integer, DiscountDays integer, BalanceDueDays integer, " &
               "PercentDiscount numeric(6,2), PercentMonthlyCharge numeric(6,2), AmountPaid numeric(12,2), Inclusive boolean, " &
               "ItemNumber varchar(30), Quantity numeric(12,3), Description varchar(255), Price numeric(12,4), IncTaxPrice numeric(12,4), " &
               "Discount numeric(6,2), Total numeric(12,2), IncTaxTotal numeric(12,2), Job varchar(15), TaxCode varchar(3), GSTAmount numeric(12,2))")
        ' Values are bound to positional ? placeholders, in order.
        PgExec("insert into " & Schema & ".Cards (LastName) values (?)", "Acme Ltd")
        ' Sets up three items. SVC1 is sold. OLD1 exists but is not sold. kit1 is sold, and its
        ' lower case is used in the ordering test.
        PgExec("insert into " & Schema & ".Items (ItemNumber, ItemIsSold) values (?, ?), (?, ?), (?, ?)", "SVC1", "Y", "OLD1", "N", "kit1", "Y")
        ' The cache is cleared so nothing looked up against another test's schema carries into
        ' this one.
        Invoice.ClearCache()
        ' ConnSettings runs "set search_path" on connect, so unqualified table names in Invoice's
        ' SQL resolve to this test's schema.
        Return PgConnectionString & ";ConnSettings=set search_path to " & Schema
    End Function

    ''' <summary>
    ''' An invoice as Invoice.Load fills it from GetInvoicesForExport and GetInvoiceItem.
    ''' </summary>
    Private Shared Function LoadedInvoice(Company As String, ParamArray Lines As Object()) As Invoice
        ' Lines are triples of item number, quantity and ex-GST price. Every other field is set as
        ' the loader sets it.
        Dim I As New Invoice
        I.InvoiceID = 42
        I.SaleStatus = Invoice.SaleStati.Invoice
        I.AddressLine1 = "1 Main St" & vbCrLf & "Level 2"
        I.AddressLine2 = ""
        I.AddressLine3 = ""
        I.AddressLine4 = ""
        I.CoLastName = Company
        I.Comment = "J Smith"
        I.Memo = "C-77"
        I.CustomersNumber = "PO-9"
        I.PaymentIsDue = Invoice.PaymentDueTypes.DayOfMonthAfterEOM
        I.SaleDate = New Date(2024, 1, 5)
        For N As Integer = 0 To Lines.Length - 1 Step 3
            Dim Item As New Invoice.InvoiceItem
            Item.ItemNumber = CStr(Lines(N))
            Item.Quantity = CDbl(Lines(N + 1))
            Item.PriceExGST = CDbl(Lines(N + 2))
            Item.Description = "Line " & (N \ 3 + 1)
            Item.Job = ""
            Item.TaxCode = Invoice.TaxCodes.S
            I.Items.Add(Item)
        Next
        Return I
    End Function

    <Fact>
    Public Sub AValidInvoiceIsInsertedIntoImportItemSalesWithItsGst()
        Dim Myob As New SydaRa.DB.ODBCDatabase(NewMyob())
        ' The company name is in capitals while Cards holds it in mixed case. Validation still
        ' passes below, so the match ignores case.
        Dim I As Invoice = LoadedInvoice("ACME LTD", "SVC1", 3, 0.99)
        I.InvoiceNumberPrefix = "WN"
        I.DeliveryStatus = Invoice.DeliveryStati.ToBeEmailed
        Myob.OpenConnection()
        I.Validate(Myob)
        ' ErrorMessage is the assertion message, so a failure shows why validation failed.
        Assert.False(I.HasError, I.ErrorMessage)

        ' As SynchronizeInvoices exports: one transaction, ended by END TRANSACTION, then committed.
        Dim T As OdbcTransaction = Myob.DBConn.BeginTransaction()
        ' Export, END TRANSACTION and Commit all run on the same connection and transaction, in
        ' that order.
        I.Export(T)
        Dim EndCmd As New OdbcCommand("END TRANSACTION", Myob.DBConn)
        EndCmd.Transaction = T
        EndCmd.ExecuteNonQuery()
        T.Commit()

        ' Single() also asserts that Export inserted exactly one row.
        Dim Row As DataRow = Myob.GetDT("select * from Import_Item_Sales").Rows.Cast(Of DataRow).Single()
        Myob.CloseConnection()
        ' The invoice number is the prefix followed by InvoiceID: "WN" & 42.
        Assert.Equal("WN42", Row("InvoiceNumber"))
        ' The CrLf inside the address line becomes a single space.
        Assert.Equal("1 Main St Level 2", Row("AddressLine1"))
        Assert.Equal("05-01-2024", Row("SaleDate"))
        Assert.Equal("E", Row("DeliveryStatus"))
        Assert.Equal("I", Row("SaleStatus"))
        ' DayOfMonthAfterEOM is written as 5.
        Assert.Equal(5, CInt(Row("PaymentIsDue")))
        ' Total 2.97 is 3 × 0.99. IncTaxTotal 3.34 is 2.97 + 0.37 GST, and IncTaxPrice 1.11 is the
        ' unit price with tax.
        Assert.Equal(2.97D, CDec(Row("Total")))
        Assert.Equal(0.37D, CDec(Row("GSTAmount")))
        Assert.Equal(3.34D, CDec(Row("IncTaxTotal")))
        Assert.Equal(1.11D, CDec(Row("IncTaxPrice")))
        ' Freight GST and the monthly charge are left blank for MYOB when zero; the freight amount is not.
        Assert.True(IsDBNull(Row("FreightGSTAmount")))
        Assert.True(IsDBNull(Row("PercentMonthlyCharge")))
        Assert.Equal(0D, CDec(Row("FreightAmount")))
    End Sub

    <Fact>
    Public Sub AnUnknownCustomerOrItemFailsValidation()
        Dim Myob As New SydaRa.DB.ODBCDatabase(NewMyob())
        Myob.OpenConnection()
        Dim Stranger As Invoice = LoadedInvoice("Acme", "SVC1", 1, 10)
        ' The company "Acme" has no card, so validation fails on the company alone.
        Stranger.Validate(Myob)
        ' An item that exists but is not sold counts as missing, and is named once for its two lines.
        Dim Unsold As Invoice = LoadedInvoice("Acme Ltd", "OLD1", 1, 10, "SVC1", 1, 10, "OLD1", 2, 5)
        Unsold.Validate(Myob)
        Dim Empty As Invoice = LoadedInvoice("Acme Ltd")
        ' An invoice with no lines fails with its own message.
        Empty.Validate(Myob)
        ' "kit1" comes after "SVC1" in the database's order, though it compares lower.
        Dim LowerCase As Invoice = LoadedInvoice("Acme Ltd", "kit1", 1, 10)
        LowerCase.Validate(Myob)
        Myob.CloseConnection()

        Assert.True(Stranger.HasError)
        ' The company error does not also list item numbers, since SVC1 is valid.
        Assert.Contains("register the company 'Acme' in MYOB", Stranger.ErrorMessage)
        Assert.DoesNotContain("Item Number", Stranger.ErrorMessage)
        Assert.True(Unsold.HasError)
        ' OLD1 appears once, at the end after "Item Number(s): " and CrLf, even though it is on
        ' two lines.
        Assert.EndsWith("Item Number(s): " & vbCrLf & "OLD1", Unsold.ErrorMessage)
        Assert.DoesNotContain("register the company", Unsold.ErrorMessage)
        Assert.Contains("no line items", Empty.ErrorMessage)
        Assert.False(LowerCase.HasError, LowerCase.ErrorMessage)
    End Sub

    <Fact>
    Public Sub AStatusWithoutAnImportCodeStopsTheExport()
        Dim I As Invoice = LoadedInvoice("Acme Ltd", "SVC1", 1, 10)
        ' The delivery status is cast to a value that has no import code.
        I.DeliveryStatus = CType(9, Invoice.DeliveryStati)
        ' Export is given no transaction and fails on formatting, so the status check comes before
        ' any database work.
        Assert.Contains("Delivery status '9' does not have a formatted version", Assert.ThrowsAny(Of Exception)(Sub() I.Export(Nothing)).Message)
        ' Delivery is set back to a valid status so that the sale status check is reached next.
        I.DeliveryStatus = Invoice.DeliveryStati.AlreadyPrintedOrSent
        I.SaleStatus = CType(9, Invoice.SaleStati)
        Assert.Contains("No format has been specified for SaleStatus enumeration '9'", Assert.ThrowsAny(Of Exception)(Sub() I.Export(Nothing)).Message)
    End Sub

    <Fact>
    Public Sub LineTotalsRoundTheTaxOnTheRoundedLineTotal()
        ' The second line's 10.004 rounds to 10.00, so the invoice total is 2.97 + 10.00 = 12.97.
        ' The 10-digit precision below absorbs floating-point noise.
        Dim I As Invoice = LoadedInvoice("Acme Ltd", "SVC1", 3, 0.99, "SVC1", 1, 10.004)
        Dim Line As Invoice.InvoiceItem = CType(I.Items(0), Invoice.InvoiceItem)
        Assert.Equal(1.11, Line.PriceIncGST)
        Assert.Equal(2.97, Line.TotalExGST)
        Assert.Equal(0.37, Line.GSTAmount)
        Assert.Equal(3.34, Line.TotalIncGST, 10)
        Assert.Equal(12.97, I.TotalExGST, 10)
    End Sub

    <Fact>
    Public Sub KnownMyobErrorsAreTranslatedOrSilenced()
        ' A known connect error becomes a friendly message, the RECALCULATED warning [10234] is
        ' silenced to "", and an unlisted error such as [20001] passes through unchanged.
        Assert.StartsWith("We could not connect to MYOB.", Invoice.ParseErrorMessage("ERROR [HY000] Cannot determine if MYOB was autostarted"))
        Assert.Equal("", Invoice.ParseErrorMessage("[10234] total does not match; RECALCULATED"))
        Assert.Equal("[20001] File is busy; Import did not start", Invoice.ParseErrorMessage("[20001] File is busy; Import did not start"))
    End Sub

    <Fact>
    Public Sub PaymentsRunAsADsnTransport()
        ' A GUID-based name gives each run its own table.
        Dim Table As String = "pay" & Guid.NewGuid().ToString("N").Substring(0, 10)
        PgExec("create table " & Table & " (paymentid integer primary key, invoicenumber varchar(20), amount numeric(12,2))")
        PgExec("insert into " & Table & " values (?, ?, ?), (?, ?, ?)", 1, "WN42", 3.34, 2, "WN43", 10)
        Dim S As New SynchronizePayments.SynchronizePayments
        S.StorageFolderOnDiskOverride = NewTransportFolder()
        S.SourceDSN = PgDsn
        S.SourceDBUsername = PgUser
        S.SourceDBPassword = PgPassword
        ' The service type is given by the full type name. XMLFileToDisk writes the batch as XML
        ' files into SaveToDirectory.
        S.ServiceType = GetType(XMLFileToDisk).FullName
        S.SaveToDirectory = Path.Combine(S.StorageFolderOnDiskOverride, "out")
        S.Mappings.Add(MappingOf(New SydaRa.DB.ODBCDatabase(PgConnectionString), Table, "", "paymentid"))
        S.BatchSize = 20
        S.Initialize()
        S.SynchronizeAndUpdate()
        S.Dispose()

        ' Exactly one XML file is expected. Its rows are sorted before comparison because their
        ' order is not fixed.
        Dim Sent As DataTable = ReceivedFiles(S.SaveToDirectory, "*.xml").Single().Tables(0)
        Assert.Equal({"WN42", "WN43"}, Sent.Rows.Cast(Of DataRow).Select(Function(R) R("invoicenumber").ToString()).OrderBy(Function(N) N).ToArray())
    End Sub

    ''' <summary>
    ''' The sale-ID job reaches MYOB only with the invoices that SQL Server's GetInvoicesPendingSaleID
    ''' gives, and no SQL Server runs here: what runs is each connection it needs, in turn.
    ''' </summary>
    <Fact>
    Public Sub TheSaleIdJobStopsAtEachConnectionItLacks()
        Dim S As New SynchronizeSaleID.SynchronizeSaleID
        S.StorageFolderOnDiskOverride = NewTransportFolder()
        Using Traced As New TraceCapture
            ' With nothing set, the run stops at the first connection string. Each later run
            ' supplies one more setting and stops at the next missing piece.
            S.SynchronizeAndUpdate()
            Assert.True(Traced.Has("error: No MYOB connection string has been specified"))
            S.MYOBConnectionString = NewMyob()
            S.SynchronizeAndUpdate()
            Assert.True(Traced.Has("error: No SQL connection string has been specified"))
            ' Connect Timeout=5 limits how long the failed open takes.
            S.SqlConnectionString = "Server=127.0.0.1," & FreePort() & ";Database=BRITEVIA;User Id=dta;Password=x;Connect Timeout=5"
            S.SynchronizeAndUpdate()
            Assert.True(Traced.Has("error: The SQL connection could not be opened"))
        End Using
    End Sub

    <Fact>
    Public Sub TheSettingsControlsShowAndSaveTheSettings()
        Dim Inv As New SynchronizeInvoices.SynchronizeInvoices
        Inv.InvoiceNumberPrefix = "WN"
        Inv.AllowDuplicates = True
        Using C As SettingsControlBase = Inv.GetSettingsControl()
            Using F As New Form
                F.Controls.Add(C)
                F.Show()
                ' Loading the control fills it from the job's current properties.
                Assert.Equal("WN", C.Controls.Find("TxtInvoicePrefix", True)(0).Text)
                Assert.True(CType(C.Controls.Find("ChkAllowDuplicates", True)(0), CheckBox).Checked)
                ' Spaces are typed around both values to show what Save trims and what it keeps.
                C.Controls.Find("TxtMYOBConn", True)(0).Text = " Dsn=MYOB "
                C.Controls.Find("TxtInvoiceSuffix", True)(0).Text = " -NZ "
                C.Save()
            End Using
        End Using
        ' Prefix and suffix are trimmed, connection strings kept as typed.
        Assert.Equal(" Dsn=MYOB ", Inv.MYOBConnectionString)
        Assert.Equal("-NZ", Inv.InvoiceNumberSuffix)
        Assert.Equal("", Inv.CheckSettings())
        Inv.InvoiceNumberPrefix = "WELL"
        ' "WELL" is four characters, over the three-character limit, while "WN" passed.
        Assert.Contains("may not be longer than three characters", Inv.CheckSettings())

        Dim Sale As New SynchronizeSaleID.SynchronizeSaleID
        Using C As SettingsControlBase = Sale.GetSettingsControl()
            Using F As New Form
                F.Controls.Add(C)
                F.Show()
                ' A new job starts with missing invoices treated as errors; unchecking it and
                ' saving turns the property off.
                Assert.True(CType(C.Controls.Find("ChkMissingInvoicesAreError", True)(0), CheckBox).Checked)
                CType(C.Controls.Find("ChkMissingInvoicesAreError", True)(0), CheckBox).Checked = False
                C.Controls.Find("TxtSqlConn", True)(0).Text = "Server=britevia"
                C.Save()
            End Using
        End Using
        Assert.False(Sale.TreatMissingInvoicesAsError)
        Assert.Equal("Server=britevia", Sale.SqlConnectionString)
    End Sub

End Class
