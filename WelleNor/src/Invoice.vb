' Models one sales invoice read from a SQL Server database and writes it, one row per line item,
' into an import table of an accounting database reached over ODBC. Load fills the header fields
' and, optionally, the InvoiceItem list from a data row and a stored procedure. Validate checks
' the customer name and item numbers against the accounting data and collects messages read
' through HasError and ErrorMessage. Export then inserts every item inside a transaction the
' caller supplies. Progress is reported through Status, and a customer-name table is cached in
' shared fields for all instances.
Imports SydaRa
Imports System.Data.SqlClient
Imports WelleNor.Database

Public Class Invoice
    ''' <summary>
    ''' One line of the invoice. All its money values derive from Quantity, PriceExGST and a fixed
    ''' GST rate of 0.125, each rounded to two places with Math.Round's default banker's rounding.
    ''' </summary>
    Public Class InvoiceItem
        Public ItemNumber As String
        Public Quantity As Double
        Public Description As String
        Public PriceExGST As Double
        Public Discount As Double
        Public Job As String
        Public TaxCode As TaxCodes
        Private GSTRate As Double = 0.125

        ReadOnly Property PriceIncGST() As Double
            Get
                ' For example, a PriceExGST of 10 gives 10 × 1.125 = 11.25.
                Return System.Math.Round(PriceExGST * (1 + GSTRate), 2)
            End Get
        End Property

        ReadOnly Property TotalExGST() As Double
            Get
                Return System.Math.Round(Quantity * PriceExGST, 2)
            End Get
        End Property

        ReadOnly Property GSTAmount() As Double
            Get
                ' Rounded from the already rounded TotalExGST: quantity 3 at 10.00 gives 30.00 and
                ' GST 3.75, so TotalIncGST is 33.75.
                Return System.Math.Round(TotalExGST * GSTRate, 2)
            End Get
        End Property

        ReadOnly Property TotalIncGST() As Double
            Get
                ' This is the sum of two rounded values, so it can differ by a cent from Quantity
                ' × PriceIncGST: quantity 2 at 0.05 gives 0.10 + 0.01 = 0.11 here, but 2 × 0.06 =
                ' 0.12.
                Return TotalExGST + GSTAmount
            End Get
        End Property
    End Class

    Public CoLastName As String

    Public AddressLine1 As String
    Public AddressLine2 As String
    Public AddressLine3 As String
    Public AddressLine4 As String

    Public InvoiceNumberPrefix As String = ""

    ''' <summary>
    ''' A prefix "INV", InvoiceID 42 and an empty suffix give "INV42"; this is the invoice number
    ''' written on every exported row.
    ''' </summary>
    ReadOnly Property InvoiceNumber() As String
        Get
            Return InvoiceNumberPrefix & InvoiceID.ToString & InvoiceNumberSuffix
        End Get
    End Property

    Public InvoiceNumberSuffix As String = ""
    ''' <summary>
    ''' CDate(Nothing) is the default Date; Load overwrites it from the export timestamp column.
    ''' </summary>
    Public ExportDate As Date = CDate(Nothing)
    Public InvoiceID As Integer
    Public SaleDate As Date
    Public CustomersNumber As String
    Public Comment As String
    Public Memo As String
    Public DeliveryStatus As DeliveryStati
    Public FreightAmount As Double
    Public FreightTaxCode As TaxCodes
    Public FreightGSTAmount As Double
    Public SaleStatus As SaleStati
    Public PaymentIsDue As PaymentDueTypes
    Public DiscountDays As Integer
    Public BalanceDueDays As Integer
    Public PercentDiscount As Double
    Public PercentMonthlyCharge As Double
    Public AmountPaid As Double
    Public TaxInclusive As Boolean

    ''' <summary>
    ''' Holds only InvoiceItem objects; the For Each loops cast each element to InvoiceItem and
    ''' would throw on anything else.
    ''' </summary>
    Public Items As New ArrayList

    Public Event StatusChanged(ByVal Msg As String)
    Private _Status As String = ""

    ''' <summary>
    ''' Every assignment raises StatusChanged, even when the text is unchanged, so handlers see each
    ''' stage of Load, Validate and Export.
    ''' </summary>
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
            RaiseEvent StatusChanged(_Status)
        End Set
    End Property

    ''' <summary>
    ''' Replaced with a new builder at the start of each Validate, so HasError and ErrorMessage
    ''' describe only the latest validation.
    ''' </summary>
    Private _ErrorMessage As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
    ReadOnly Property HasError() As Boolean
        Get
            Return (_ErrorMessage.Length > 0)
        End Get
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return _ErrorMessage.ToString
        End Get
    End Property

    ''' <summary>
    ''' Sums the per-item rounded totals, so freight and GST are not included.
    ''' </summary>
    ReadOnly Property TotalExGST() As Double
        Get
            Dim Total As Double = 0
            For Each Item As InvoiceItem In Items
                Total += Item.TotalExGST
            Next
            Return Total
        End Get
    End Property

    ReadOnly Property LongDescription() As String
        Get
            ' Used in the status and trace messages during export and validation.
            Return "Invoice #" & InvoiceNumber & " " & CoLastName & ", Claim #" & Memo & ", PO #" & CustomersNumber & " (" & Comment & ")"
        End Get
    End Property


    ''' <summary>
    ''' Shared by all instances, so validating a batch of invoices reads the customer table at most
    ''' about once every 20 seconds.
    ''' </summary>
    Private Shared _MYOBCustomerList As DataTable = Nothing
    Private Shared LastMYOBCustomerListSynchTime As Date
    ''' <summary>
    ''' Resetting the time to the default Date forces the next read to reload; the cached table
    ''' itself is kept until then.
    ''' </summary>
    Public Shared Sub ClearCache()
        LastMYOBCustomerListSynchTime = CDate(Nothing)
    End Sub
    Private Shared ReadOnly Property MYOBCustomerList(ByVal MyobDB As SydaRa.DB.ODBCDatabase) As DataTable
        Get
            ' Reloads when nothing is cached, after ClearCache, or when the last load is more than
            ' 20 seconds old. MyobDB is used only on reload, so a cached table may have come from
            ' a different database object.
            If _MYOBCustomerList Is Nothing OrElse LastMYOBCustomerListSynchTime = CDate(Nothing) OrElse (LastMYOBCustomerListSynchTime < Now.AddSeconds(-20)) Then
                _MYOBCustomerList = MyobDB.GetDT("select LastName from Cards", False)
                LastMYOBCustomerListSynchTime = Now
            End If
            Return _MYOBCustomerList
        End Get
    End Property

    Public Shared Function ParseErrorMessage(ByVal Err As String) As String
        ' Static, so the lookup table is built on the first call and reused by later calls.
        Static ParseError As Dictionary(Of String, String)
        If ParseError Is Nothing Then
            ParseError = New Dictionary(Of String, String)
            ParseError("cannot determine if myob was autostarted") = "We could not connect to MYOB. Please try opening the MYOB application and running the synchronization again. If this fails, try restarting your computer."
            ParseError("data source name not found") = "Your computer has not been configured to connect to MYOB. Please contact your developer."
            ParseError("invalid or blank discount days") = ""
            ParseError("Total does not match; recalculated") = ""
        End If
        ' Case-insensitive substring match. The first key found while enumerating decides the
        ' result, keys mapped to empty text return empty text, and input matching no key is
        ' returned unchanged. A Nothing input throws here.
        Dim s As String = Err.ToLower
        For Each Key_Value As KeyValuePair(Of String, String) In ParseError
            If s.IndexOf(Key_Value.Key.ToLower) <> -1 Then
                Return Key_Value.Value
            End If
        Next
        Return Err
    End Function

    ''' <summary>
    ''' Single-letter codes are written to the SaleStatus column. Values outside the three enum
    ''' members, such as one from an integer cast, throw.
    ''' </summary>
    Private Function FormatSaleStatus(ByVal S As SaleStati) As String
        Dim o As Object
        Select Case S
            Case SaleStati.Invoice
                o = "I"  ' invoice
            Case SaleStati.Order
                o = "O"  ' order
            Case SaleStati.Quote
                o = "Q"  ' quote
            Case Else
                Throw New Exception("No format has been specified for SaleStatus enumeration '" & S.ToString & "'")
        End Select
        Return o
    End Function

    ''' <summary>
    ''' Single-letter codes are written to the DeliveryStatus column; any value without a mapping
    ''' throws before the insert is built.
    ''' </summary>
    Private Function FormatDeliveryStatus(ByVal D As DeliveryStati) As String
        Select Case D
            Case DeliveryStati.AlreadyPrintedOrSent
                Return "A"  ' delivery, not tracked
            Case DeliveryStati.ToBeEmailed
                Return "E" ' email or fax
            Case DeliveryStati.ToBePrinted
                Return "P" ' to be printed
            Case DeliveryStati.ToBePrintedAndEmailed
                Return "B" ' both printed and emailed
            Case Else
                Throw New Exception("Delivery status '" & D.ToString & "' does not have a formatted version")
        End Select
    End Function

    ''' <summary>
    ''' Two-digit day, two-digit month and four-digit year separated by hyphens, used only for
    ''' SaleDate.
    ''' </summary>
    Private Const MYOB_DATE_FORMAT As String = "dd-MM-yyyy"

    Public Enum TaxCodes
        S
    End Enum

    Public Enum SaleStati
        Quote
        Order
        Invoice
    End Enum

    ''' <summary>
    ''' Exported by numeric value, counting from COD = 0, so DayOfMonthAfterEOM, which Load assigns,
    ''' is written as 5.
    ''' </summary>
    Public Enum PaymentDueTypes
        COD
        Prepaid
        InAGivenNumberOfDays
        OnADayOfTheMonth
        NumberOfDaysAfterEOM
        DayOfMonthAfterEOM
    End Enum

    Public Enum DeliveryStati
        ToBePrinted
        ToBeEmailed
        ToBePrintedAndEmailed
        AlreadyPrintedOrSent
    End Enum


    ''' <summary>
    ''' Runs Cmd as a stored procedure and fills a new table, the same steps Database.GetDT takes
    ''' for SQL commands.
    ''' </summary>
    Private Function GetDT(ByVal Cmd As SqlCommand) As DataTable
        Cmd.CommandType = CommandType.StoredProcedure
        Dim Adapter As New SqlDataAdapter(Cmd)
        Dim Res As New DataTable
        Adapter.Fill(Res)
        Return Res
    End Function


    ''' <summary>
    ''' Invoice must contain every column read below. With LoadItems set to False, Items stays
    ''' empty, and Validate then reports the invoice as having no line items.
    ''' </summary>
    Public Sub Load(ByVal BRITEVIADatabase As SydaRa.DB.MSSqlServer, ByVal Invoice As DataRow, Optional ByVal LoadItems As Boolean = True)
        ' Cleared first so that reloading the same object does not append items twice.
        Items.Clear()
        Me.InvoiceID = SydaRa.Conversion.ToInteger(Invoice("InvoiceID"))
        Me.Status = "Loading #" & Me.InvoiceID

        ' Sale status, payment terms and the zeroed amounts are fixed for every loaded invoice
        ' rather than read from the row.
        Me.SaleStatus = SaleStati.Invoice
        Me.ExportDate = SydaRa.Conversion.ToDate(Invoice("WhenExportedToMYOB"))
        Me.AddressLine1 = SydaRa.Conversion.ToText(Invoice("BillToAdd1"))
        Me.AddressLine2 = SydaRa.Conversion.ToText(Invoice("BillToAdd2"))
        Me.AddressLine3 = SydaRa.Conversion.ToText(Invoice("BillToAdd3"))
        Me.AddressLine4 = SydaRa.Conversion.ToText(Invoice("BillToAdd4"))
        Me.AmountPaid = 0
        Me.BalanceDueDays = 0
        Me.CoLastName = SydaRa.Conversion.ToText(Invoice("CoLastName"))
        ' ClaimantName, ClaimNumber and PurchaseOrderNumber map to Comment, Memo and
        ' CustomersNumber, which LongDescription and the export rows reuse.
        Me.Comment = SydaRa.Conversion.ToText(Invoice("ClaimantName"))
        Me.Memo = SydaRa.Conversion.ToText(Invoice("ClaimNumber"))
        Me.CustomersNumber = SydaRa.Conversion.ToText(Invoice("PurchaseOrderNumber"))
        Me.PaymentIsDue = PaymentDueTypes.DayOfMonthAfterEOM
        Me.SaleDate = SydaRa.Conversion.ToDate(Invoice("InvoiceDate"))
        Me.DiscountDays = 0

        If LoadItems Then
            Dim Cmd As New SqlCommand("GetInvoiceItem", BRITEVIADatabase.DBConn)
            Cmd.Parameters.AddWithValue("@InvoiceID", Me.InvoiceID)
            ' This local table shadows the Items field, which is why the loop adds to Me.Items.
            Dim Items As DataTable = Database.GetDT(Cmd)

            For Each Item As DataRow In Items.Rows
                Dim NewItem As New InvoiceItem

                NewItem.Quantity = SydaRa.Conversion.ToDouble(Item("Quantity"))
                NewItem.Description = SydaRa.Conversion.ToText(Item("Description"))
                NewItem.PriceExGST = SydaRa.Conversion.ToDouble(Item("UnitPrice"))
                NewItem.Discount = 0
                NewItem.Job = ""
                NewItem.TaxCode = TaxCodes.S

                ' Trimmed so that an all-space code counts as blank. Blank codes become "Private",
                ' which Validate must then find among the sold item numbers.
                Dim sItemNumber As String = SydaRa.Conversion.ToText(Item("AccCode")).Trim

                If sItemNumber = "" Then
                    NewItem.ItemNumber = "Private"
                Else
                    NewItem.ItemNumber = sItemNumber
                End If

                Me.Items.Add(NewItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each item becomes one inserted row carrying a copy of the header fields. The caller owns the
    ''' transaction and decides whether to commit or roll back, including after an item fails part
    ''' way. With no items, nothing is written.
    ''' </summary>
    Public Sub Export(ByRef Transaction As System.Data.Odbc.OdbcTransaction)
        Me.Status = "Exporting " & Me.LongDescription
        For Each Item As InvoiceItem In Me.Items
            Me.ExportItem(Transaction, Item)
        Next
    End Sub

    ''' <summary>
    ''' Reads the customer table through the 20-second cache but queries the sold items afresh on
    ''' every call.
    ''' </summary>
    Public Sub Validate(ByVal MyobDB As SydaRa.DB.ODBCDatabase)

        _ErrorMessage = New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
        Me.Status = "Validating #" & CStr(InvoiceID)

        Dim ClientIsRegisteredInMyob As Boolean
        Dim MyobClientList As DataTable = MYOBCustomerList(MyobDB)
        ClientIsRegisteredInMyob = False
        ' The customer match is on the whole name and ignores case. CoLastName must not be
        ' Nothing, or ToLower throws.
        For Each DR As DataRow In MyobClientList.Rows
            Dim LastName As String = SydaRa.Conversion.ToText(DR("LastName")).ToLower
            If Me.CoLastName.ToLower = LastName Then
                ClientIsRegisteredInMyob = True
                Exit For
            End If
        Next

        If Not ClientIsRegisteredInMyob Then
            _ErrorMessage.Append("Before you export this invoice, you must either register the company '" & Me.CoLastName & "' in MYOB, or assign a different bill-to branch in the BRITEVIA database.")
        End If

        If Me.Items.Count = 0 Then
            _ErrorMessage.Append("This invoice has no line items. Either add new line items, or delete the invoice if it is no longer valid")
        Else
            ' Collects each unmatched item number once, for a single combined message.
            Dim ItemNumbersThatDontMatch As New ArrayList
            Dim MyobItems As DataTable = MyobDB.GetDT("select ItemNumber from Items where ItemIsSold='Y' order by ItemNumber", False)

            For Each Item As InvoiceItem In Me.Items
                Dim FoundItem As Boolean = False
                If Item.ItemNumber <> "" Then
                    ' The database sort order can differ from this comparison, so the
                    ' whole list is searched for the ItemNumber that we are searching for

                    For Each DR As DataRow In MyobItems.Rows
                        ' Both sides are lowercased, so the comparison ignores case; only a result
                        ' of zero, an exact match, counts as found.
                        Dim i As Integer = String.Compare(Item.ItemNumber.ToLower, SydaRa.Conversion.ToText(DR("ItemNumber")).ToLower)
                        If i = 0 Then
                            ' We found it!
                            FoundItem = True
                            Exit For
                        End If
                    Next
                ElseIf Not ItemNumbersThatDontMatch.Contains(Item.Description) Then
                    ItemNumbersThatDontMatch.Add(Item.Description)
                End If

                ' Items that share an unmatched number are listed only once.
                If Not FoundItem AndAlso Not ItemNumbersThatDontMatch.Contains(Item.ItemNumber) Then ItemNumbersThatDontMatch.Add(Item.ItemNumber)
            Next

            If ItemNumbersThatDontMatch.Count > 0 Then
                _ErrorMessage.Append("You are trying to export the following items, but there is no matching item in MYOB. Please use MYOB to create items with the following Item Number(s): ")
                ' Each unmatched entry is appended separately to the builder after the heading.
                For Each s As String In ItemNumbersThatDontMatch
                    _ErrorMessage.Append(s)
                Next
            End If
        End If
        If Me.HasError Then
            ' Writes to the trace listeners under the "error" category; the messages are also kept
            ' for ErrorMessage.
            System.Diagnostics.Trace.WriteLine(Me.LongDescription & ": " & Me.ErrorMessage, "error")
        End If
    End Sub

    ''' <summary>
    ''' Runs the stored procedure on the SQL connection, outside the ODBC transaction used by
    ''' Export, so committing or rolling back that transaction does not change this flag. The
    ''' connection must already be open for ExecuteNonQuery.
    ''' </summary>
    Public Sub MarkInvoiceAsExported(ByVal BRITEVIADatabase As SydaRa.DB.BaseDatabase, ByVal IsExported As Boolean)
        Dim Cmd As New SqlCommand("MarkInvoiceAsExported", BRITEVIADatabase.DBConn)
        Cmd.CommandType = CommandType.StoredProcedure
        Cmd.Parameters.Add("@InvoiceID", Me.InvoiceID)
        Cmd.Parameters.Add("@IsExported", IsExported)
        Cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Builds one INSERT for the import table from the header fields and this item's values, then
    ''' runs it on the transaction's connection, enlisted in that transaction.
    ''' </summary>
    Private Sub ExportItem(ByVal Transaction As System.Data.Odbc.OdbcTransaction, ByVal Item As InvoiceItem)
        Dim Cmd As System.Data.Odbc.OdbcCommand
        Dim Ins As New SydaRa.DB.DBUpdater("Import_Item_Sales", "", "'", True)
        ' Line breaks in text fields are turned into spaces so that each value stays on one line
        ' in the import row.
        Dim br As String = vbCrLf

        Ins.AddField("CoLastName", CoLastName)
        Ins.AddField("AddressLine1", Me.AddressLine1.Replace(br, " "))
        Ins.AddField("AddressLine2", Me.AddressLine2.Replace(br, " "))
        Ins.AddField("AddressLine3", Me.AddressLine3.Replace(br, " "))
        Ins.AddField("AddressLine4", Me.AddressLine4.Replace(br, " "))
        Ins.AddField("InvoiceNumber", Me.InvoiceNumber)
        Ins.AddField("SaleDate", Me.SaleDate, MYOB_DATE_FORMAT)
        Ins.AddField("CustomersNumber", Me.CustomersNumber)
        Ins.AddField("Comment", Me.Comment.Replace(br, " "))
        Ins.AddField("Memo", Me.Memo.Replace(br, " "))
        ' The format helpers throw for unmapped statuses, which aborts this item before any SQL
        ' runs.
        Ins.AddField("DeliveryStatus", FormatDeliveryStatus(Me.DeliveryStatus))
        Ins.AddField("FreightAmount", Me.FreightAmount, False)
        Ins.AddField("FreightTaxCode", Me.FreightTaxCode.ToString)
        Ins.AddField("FreightGSTAmount", Me.FreightGSTAmount, True)
        Ins.AddField("SaleStatus", FormatSaleStatus(Me.SaleStatus))
        ' The enum is sent as its number, for example 5 for DayOfMonthAfterEOM.
        Ins.AddField("PaymentIsDue", CDbl(Me.PaymentIsDue), True)
        Ins.AddField("DiscountDays", Me.DiscountDays.ToString)
        Ins.AddField("BalanceDueDays", CDbl(Me.BalanceDueDays), False)
        Ins.AddField("PercentDiscount", Me.PercentDiscount, False)
        Ins.AddField("PercentMonthlyCharge", Me.PercentMonthlyCharge, True)
        Ins.AddField("AmountPaid", Me.AmountPaid, False)
        Ins.AddField("Inclusive", Me.TaxInclusive)

        Ins.AddField("ItemNumber", Item.ItemNumber)
        Ins.AddField("Quantity", Item.Quantity, False)
        Ins.AddField("Description", Item.Description.Replace(br, " "))
        Ins.AddField("Price", Item.PriceExGST, False)
        ' Item prices and totals come from InvoiceItem's rounded properties, for example an
        ' IncTaxTotal of 33.75 for three items at 10.00.
        Ins.AddField("IncTaxPrice", Item.PriceIncGST, False)
        Ins.AddField("Discount", Item.Discount, False)
        Ins.AddField("Total", Item.TotalExGST, False)
        Ins.AddField("IncTaxTotal", Item.TotalIncGST, False)
        Ins.AddField("Job", Item.Job)
        Ins.AddField("TaxCode", Item.TaxCode.ToString)
        Ins.AddField("GSTAmount", Item.GSTAmount, False)
        Dim SQL As String = Ins.InsertSQL
        Cmd = New System.Data.Odbc.OdbcCommand(SQL, Transaction.Connection)
        Cmd.Transaction = Transaction
        ' Logs the full statement before running it, so a failing insert can be seen in the trace.
        Trace.WriteLine(SQL)
        Cmd.ExecuteNonQuery()
    End Sub

End Class
