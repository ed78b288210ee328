' Pulls the invoices pending export from a SQL Server database through the GetInvoicesForExport
' procedure, checks each against an ODBC database, writes those that passed into its Sales data,
' and records the outcome back in SQL Server. _Transport drives the whole run, and the three
' totals it resets at its start feed AppendNotification, GetHtmlForPopup and
' ResultsAreSignificant, so those report only the latest run. The ODBC connection is opened and
' closed around each phase and each invoice rather than held open. AbortRequested is checked
' between steps, so a run can stop between invoices.
Imports MagicLibrary
Imports TorteTo
Imports SydaRa.DB
Imports SydaRa

Namespace SynchronizeInvoices

    ''' <summary>
    ''' Exports pending invoices in two passes. Every invoice is validated first over one MYOB
    ''' connection, then each invoice without an error is exported in its own MYOB transaction and
    ''' marked in the BRITEVIA database.
    ''' </summary>
    Public Class SynchronizeInvoices
        Inherits SynchronizeBase

        ''' <summary>
        ''' Both connection strings are trimmed at the start of _Transport, and a blank one ends the
        ''' run with an error trace before any connection is made.
        ''' </summary>
        Public MYOBConnectionString As String = ""
        Public SqlConnectionString As String = ""
        ''' <summary>
        ''' When set, any export exception with a non-empty parsed message rolls the invoice back
        ''' and skips it, and the list of tolerated message fragments is not consulted.
        ''' </summary>
        Public AbortOnWarning As Boolean = False
        ''' <summary>
        ''' When False, an invoice whose number, memo and date already match a row in Sales is not
        ''' written again and stays unmarked.
        ''' </summary>
        Public AllowDuplicates As Boolean = False
        Public AutomaticallyConnectExistingInvoices As Boolean = False
        ''' <summary>
        ''' Copied onto each Invoice before it is validated; CheckSettings rejects values longer
        ''' than three characters.
        ''' </summary>
        Public InvoiceNumberPrefix As String = ""
        Public InvoiceNumberSuffix As String = ""
        ''' <summary>
        ''' Chooses how a written invoice is recorded: look up its new SaleID and call
        ''' MarkInvoiceAsExported, or call MarkInvoiceExportAttempt with no ID.
        ''' </summary>
        Public SynchronizeSaleID As Boolean = False

        ''' <summary>
        ''' Totals for the latest run only; only invoices that reach the recording step add to them.
        ''' </summary>
        Private TotalExportValue As Double = 0
        Private TotalInvoiceCount As Integer = 0
        ''' <summary>
        ''' Collects each counted invoice's LongDescription for the notification mail and is rebuilt
        ''' at the start of every run.
        ''' </summary>
        Private InvoiceSummary As New SydaRa.Text.StringBuilder("<br/>", 100, True)

        ''' <summary>
        ''' Nothing is cached on this class itself; _Transport clears the Invoice cache once before
        ''' validation.
        ''' </summary>
        Protected Overrides Sub _ClearCache()

        End Sub

        Protected Overrides Sub _Dispose()

        End Sub

        Protected Overrides Sub _Synchronize()

        End Sub

        ''' <summary>
        ''' The validation pass uses one open connection for all rows, and the export pass opens a
        ''' fresh connection per invoice, closing it before anything is recorded in SQL Server.
        ''' </summary>
        Protected Overrides Sub _Transport()

            ' Resetting first means a run that stops early or finds nothing reports zero rather
            ' than the previous run's figures.
            TotalExportValue = 0
            TotalInvoiceCount = 0
            InvoiceSummary = New SydaRa.Text.StringBuilder("<br/>", 100, True)

            Status = "Opening database connections"
            Trace.WriteLine("Opening database connections")
            MYOBConnectionString = Trim(MYOBConnectionString)
            If MYOBConnectionString = "" Then
                Trace.WriteLine("No MYOB connection string has been specified", "error")
                Exit Sub
            End If
            SqlConnectionString = Trim(SqlConnectionString)
            If SqlConnectionString = "" Then
                Trace.WriteLine("No SQL connection string has been specified", "error")
                Exit Sub
            End If

            ' Fragments searched for in an export exception message when AbortOnWarning is off; a
            ' match sets IgnoreWarning, which in that branch makes the invoice count as failed, so
            ' it is rolled back and left unmarked for a later run.
            Dim AllowableWarnings As New List(Of String)()
            AllowableWarnings.Add("File is busy; Import did not start")

            Dim MYOBDB As ODBCDatabase
            Try
                MYOBDB = New ODBCDatabase(MYOBConnectionString)
            Catch ex As Exception
                Dim Err As String = Invoice.ParseErrorMessage(ex.Message)
                ' The run stops here whether or not the parsed message is empty.
                If Err <> "" Then
                    Trace.WriteLine("The MYOB connection could not be opened (" & Err & ").", "error")
                Else
                    Trace.WriteLine("The MYOB connection could not be opened (" & ex.Message & ").", "error")
                End If
                Exit Sub
            End Try

            Dim BriteviaDb As MSSqlServer

            ' The Finally closes both connections on every exit path, including the early Exit Sub
            ' statements; BriteviaDb is checked for Nothing because its constructor may have
            ' failed.
            Try

                If AbortRequested Then Exit Sub

                Try
                    BriteviaDb = New MSSqlServer(SqlConnectionString)
                    BriteviaDb.OpenConnection()

                Catch ex As Exception
                    Trace.WriteLine("The SQL connection could not be opened (" & ex.Message & ")", "error")
                    Exit Sub
                End Try

                If AbortRequested Then Exit Sub

                ' Each returned row becomes one Invoice in the validation pass; an empty result
                ' ends the run with nothing counted.
                Dim cmd As New SqlClient.SqlCommand("GetInvoicesForExport", BriteviaDb.DBConn)
                Dim Dt As DataTable = Database.GetDT(cmd)
                If Dt.Rows.Count = 0 Then
                    Trace.WriteLine("There are no invoices pending export")
                    Exit Sub
                End If

                ' Holds every validated Invoice, including those that failed; the export pass
                ' skips any with HasError.
                Dim InvoicesToExport As New ArrayList
                Dim Cnt As Integer = Dt.Rows.Count
                Dim n As Integer = 0

                Trace.WriteLine("")
                If Cnt = 1 Then
                    Trace.WriteLine("Beginning validation (one item)...", "info")
                Else
                    Trace.WriteLine("Beginning validation (" & Cnt & " items)...", "info")
                End If

                'Validate first

                MYOBDB.OpenConnection()
                ' The Finally closes the connection even when an abort exits in the middle of the
                ' loop.
                Try
                    ' Called once per run, before any invoice is loaded.
                    Invoice.ClearCache()

                    For Each r As DataRow In Dt.Rows
                        If AbortRequested Then Exit Sub
                        n += 1
                        ' Progress fraction, for example the third of eight rows gives 0.375,
                        ' shown with the "P" format as roughly 37.50% depending on culture.
                        Dim p As Double = n / Cnt
                        Status = "Validating..." & p.ToString("P")

                        Dim I As New Invoice
                        AddHandler I.StatusChanged, AddressOf OnInvoiceStatusChanged
                        I.Load(BriteviaDb, r, True)
                        I.InvoiceNumberPrefix = InvoiceNumberPrefix
                        I.InvoiceNumberSuffix = InvoiceNumberSuffix
                        I.Validate(MYOBDB)
                        ' Added whatever the validation outcome; the HasError check happens only
                        ' in the export loop.
                        InvoicesToExport.Add(I)
                    Next
                    Trace.WriteLine("Validation complete", "info")

                Finally
                    MYOBDB.CloseConnection()
                End Try

                'Export

                n = 0
                ' Equals the row count, because an abort during validation leaves the method
                ' instead of reaching here.
                Cnt = InvoicesToExport.Count

                Trace.WriteLine("")
                If Cnt = 1 Then
                    Trace.WriteLine("Beginning export (one item)...", "info")
                Else
                    Trace.WriteLine("Beginning export (" & Cnt & " items)...", "info")
                End If

                For Each I As Invoice In InvoicesToExport
                    If AbortRequested Then Exit Sub
                    n += 1
                    Dim p As Double = n / Cnt
                    Status = "Exporting..." & p.ToString("P")

                    ' Invoices that failed validation are passed over without a trace and are not
                    ' counted.
                    If Not I.HasError Then

                        Dim MYOBTrans As System.Data.Odbc.OdbcTransaction = Nothing
                        Dim HasWarning As Boolean = False

                        ' If opening fails and the parsed message is empty, the exception is
                        ' dropped and the invoice is still attempted; a non-empty message is
                        ' rethrown, reaches the outer Catch and ends the whole run.
                        Try
                            MYOBDB.OpenConnection()
                        Catch ex As Exception
                            Dim Err As String = Invoice.ParseErrorMessage(ex.Message)
                            If Err <> "" Then Throw New Exception("The connection to the MYOB database could not be opened (" & Err & ").")
                        End Try

                        Try

                            Dim SQL As String = ""
                            Dim HasDuplicateSale As Boolean = False

                            Dim InvNo As String = I.InvoiceNumber
                            Dim Memo As String = I.Memo
                            ' The same day, abbreviated month and four-digit year text is used in
                            ' the later SaleID lookup, so both queries match rows the same way.
                            Dim InvDate As String = I.SaleDate.ToString("dd MMM yyyy")

                            ' A failed check leaves HasDuplicateSale False, so the invoice is
                            ' written as if new; the failure is traced only when the parsed
                            ' message is non-empty.
                            Try
                                SQL = "select SaleID from Sales where InvoiceNumber=? and Memo=? and InvoiceDate=?"
                                Dim dupecmd As New Odbc.OdbcCommand(SQL, MYOBDB.DBConn)
                                dupecmd.Parameters.AddWithValue("@InvoiceNumber", InvNo)
                                dupecmd.Parameters.AddWithValue("@Memo", Memo)
                                dupecmd.Parameters.AddWithValue("@InvoiceDate", InvDate)
                                Dim Dt2 As New DataTable
                                Dim da As New Odbc.OdbcDataAdapter(dupecmd)
                                da.Fill(Dt2)
                                HasDuplicateSale = Dt2.Rows.Count > 0

                            Catch ex As Exception
                                Dim Err As String = Invoice.ParseErrorMessage(ex.Message)
                                If Err <> "" Then Trace.WriteLine("The system could not check for duplicates (" & ex.Message & "). The SQL was '" & SQL & "'", "info")
                            End Try

                            ' Not a duplicate: written. Duplicate with AllowDuplicates: written
                            ' again with an info trace. Duplicate without it: HasWarning is set
                            ' and the invoice is skipped unmarked.
                            If Not HasDuplicateSale Or AllowDuplicates Then

                                If HasDuplicateSale Then Trace.WriteLine("This invoice already exists in MYOB but will be re-exported. To change this behaviour, please adjust your system settings", "info")

                                ' The export and the END TRANSACTION statement run inside one
                                ' transaction that is committed only after both succeed.
                                MYOBTrans = MYOBDB.DBConn.BeginTransaction()
                                I.Export(MYOBTrans)
                                Dim cmd3 As New System.Data.Odbc.OdbcCommand("END TRANSACTION", MYOBDB.DBConn)
                                cmd3.Transaction = MYOBTrans
                                cmd3.ExecuteNonQuery()
                                MYOBTrans.Commit()

                                HasWarning = False
                            Else
                                HasWarning = True
                                Trace.WriteLine("Invoice '" & InvNo & "' will not be exported because it already exists in MYOB. You can change this behaviour in your system settings", "error")

                            End If

                        Catch ex As Exception


                            ' An exception whose parsed message is empty leaves HasWarning False
                            ' and rolls nothing back, so the invoice is still recorded and counted
                            ' as exported.
                            Dim err As String = Invoice.ParseErrorMessage(ex.Message)
                            If err = "" Then
                                HasWarning = False
                            Else

                                Dim IgnoreWarning As Boolean = False

                                Try
                                    ' Takes the first bracketed number in the raw message, for
                                    ' example "[12345]" gives 12345, which falls in 10000 to 19999
                                    ' and sets IgnoreWarning; "[300]" clears it; a message with no
                                    ' bracketed number sets it.
                                    Dim regex As New System.Text.RegularExpressions.Regex("\[(?<errorcode>[0-9]+)\]", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                                    Dim m As System.Text.RegularExpressions.Match = regex.Match(ex.Message)
                                    Dim ErrorCode As Integer = 0

                                    If m.Success Then
                                        ' The named group is the pattern's only group, so it is
                                        ' group 1.
                                        ErrorCode = SydaRa.Conversion.ToInteger(m.Result("${1}"))
                                        IgnoreWarning = ErrorCode >= 10000 And ErrorCode < 20000
                                    Else
                                        IgnoreWarning = True
                                    End If

                                Catch ex2 As Exception
                                    Trace.WriteLine("An unknown error could not be parsed: " & ex.Message, "error")
                                    IgnoreWarning = True
                                End Try

                                ' In this branch every such exception skips the invoice, and
                                ' IgnoreWarning only selects the trace text; the loop still goes
                                ' on to the next invoice.
                                If AbortOnWarning Then
                                    HasWarning = True
                                    If IgnoreWarning Then
                                        Trace.WriteLine(err, "error")
                                    Else
                                        Trace.WriteLine("The export aborted due to warning: " & err & ". To change this behaviour, please adjust your settings", "error")
                                    End If

                                Else

                                    For Each errorMsg As String In AllowableWarnings

                                        If ex.Message.IndexOf(errorMsg) <> -1 Then
                                            IgnoreWarning = True
                                            Exit For
                                        End If

                                    Next

                                    ' HasWarning follows IgnoreWarning here: codes 10000 to 19999,
                                    ' messages without a bracketed code and listed fragments roll
                                    ' back and skip, while any other code, such as "[300]" without
                                    ' a listed fragment, lets the invoice be recorded as exported.
                                    HasWarning = IgnoreWarning

                                    If IgnoreWarning Then
                                        Trace.WriteLine(err, "error")
                                    Else
                                        If err <> "" Then Trace.WriteLine("MYOB has thrown a warning, but the export will continue: " & err, "info")
                                    End If

                                End If

                            End If

                            ' MYOBTrans is Nothing when the failure came before BeginTransaction;
                            ' an error from Rollback itself is ignored.
                            If HasWarning Then
                                If Not MYOBTrans Is Nothing Then
                                    Try
                                        MYOBTrans.Rollback()
                                    Catch ex2 As Exception
                                    End Try
                                End If
                            End If

                        Finally
                            MYOBDB.CloseConnection()
                        End Try

                        ' Reached after a clean export and also after an exception judged not to
                        ' be a warning.
                        If Not HasWarning Then

                            ' Stays 0 when the lookup fails, and MarkInvoiceAsExported is still
                            ' called with that value.
                            Dim MYOBSaleID As Integer = 0

                            If Me.SynchronizeSaleID Then

                                MYOBDB.OpenConnection()

                                Try

                                    Dim InvNo As String = I.InvoiceNumber
                                    Dim Memo As String = I.Memo
                                    Dim InvDate As String = I.SaleDate.ToString("dd MMM yyyy")

                                    Dim SQL As String = "select SaleID from Sales where InvoiceNumber=? and Memo=? and InvoiceDate=?"
                                    Dim cmd2 As New Odbc.OdbcCommand(SQL, MYOBDB.DBConn)
                                    cmd2.Parameters.AddWithValue("@InvoiceNumber", InvNo)
                                    cmd2.Parameters.AddWithValue("@Memo", Memo)
                                    cmd2.Parameters.AddWithValue("@InvoiceDate", InvDate)
                                    ' When several sales match, as after a permitted re-export,
                                    ' the first row returned is used.
                                    MYOBSaleID = SydaRa.Conversion.ToInteger(cmd2.ExecuteScalar())

                                    ' The thrown exception is caught just below and only traced,
                                    ' so recording continues with an ID of 0.
                                    If MYOBSaleID <= 0 Then Throw New Exception("The returned Sale ID was zero (" & cmd2.CommandText & ")")

                                Catch ex As Exception
                                    Trace.WriteLine("The invoice was exported however the new MYOB invoice number could not be obtained (" & ex.Message & ") and your BRITEVIA copy will not have reverse updates available", "error")

                                Finally
                                    MYOBDB.CloseConnection()

                                End Try

                                Try

                                    ' A failure here is only traced; the invoice is still counted,
                                    ' and it may be picked up again by the next run.
                                    Dim cmd2 As New SqlClient.SqlCommand("MarkInvoiceAsExported", BriteviaDb.DBConn)
                                    cmd2.CommandType = CommandType.StoredProcedure
                                    cmd2.Parameters.AddWithValue("@InvoiceID", I.InvoiceID)
                                    cmd2.Parameters.AddWithValue("@IsExported", True)
                                    cmd2.Parameters.AddWithValue("@MYOBSaleID", MYOBSaleID)
                                    cmd2.ExecuteNonQuery()
                                    Trace.WriteLine("Invoice successfully exported - the new MYOB Sale ID is " & MYOBSaleID)

                                Catch ex As Exception
                                    Trace.WriteLine("The invoice was exported however it could not be marked as such in the BRITEVIA database. Please manually mark this invoice as exported, otherwise a duplicate copy may be made the next time this synchronization runs", "error")

                                End Try

                            Else

                                Try

                                    ' Records only that an export was attempted, with no SaleID.
                                    Dim cmd2 As New SqlClient.SqlCommand("MarkInvoiceExportAttempt", BriteviaDb.DBConn)
                                    cmd2.CommandType = CommandType.StoredProcedure
                                    cmd2.Parameters.AddWithValue("@InvoiceID", I.InvoiceID)
                                    cmd2.ExecuteNonQuery()
                                    Trace.WriteLine("Export complete, pending confirmation")

                                Catch ex As Exception
                                    Trace.WriteLine("The invoice was exported however it could not be marked as such in the BRITEVIA database. Please manually mark this invoice as exported, otherwise a duplicate copy may be made the next time this synchronization runs", "error")

                                End Try


                            End If

                            ' Counted whenever MYOB accepted the invoice, even if marking it in
                            ' BRITEVIA failed.
                            TotalInvoiceCount += 1
                            TotalExportValue += I.TotalExGST
                            InvoiceSummary.Append(I.LongDescription)

                        End If
                    Else

                    End If

                    Trace.WriteLine("")
                Next

            Catch ex As Exception
                Trace.WriteLine("An unknown exception has arisen: " & ex.ToString, "error")

            Finally
                If Not MYOBDB Is Nothing Then MYOBDB.CloseConnection()
                If Not BriteviaDb Is Nothing Then BriteviaDb.CloseConnection()
            End Try

        End Sub

        ''' <summary>
        ''' Forwards each invoice's status messages to the trace output.
        ''' </summary>
        Private Sub OnInvoiceStatusChanged(ByVal Msg As String)
            Trace.WriteLine(Msg)
        End Sub

        ''' <summary>
        ''' Returns an empty string when the settings are acceptable, otherwise the message to show.
        ''' </summary>
        Public Overrides Function CheckSettings() As String
            If InvoiceNumberPrefix.Length > 3 Or InvoiceNumberSuffix.Length > 3 Then
                Return "The invoice number prefix and suffix may not be longer than three characters"
            Else
                Return ""
            End If

        End Function

        Public Overrides Function GetSettingsControl() As SettingsControlBase

            Return New SettingsControl(Me)

        End Function

        Public Overrides ReadOnly Property SynchDescription As String
            Get
                Return "Synchronizes information between the BRITEVIA Client and Invoicing Management System, and MYOB Premier"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchName As String
            Get
                Return "BRITEVIA-MYOB Invoice Synchronization"
            End Get
        End Property

        Public Overrides Sub Initialize()

        End Sub

        ''' <summary>
        ''' Adds nothing when no invoice was counted; for two invoices totalling 1234.5 the body
        ''' gains "2 invoices have been exported to MYOB, with a total value of $1,234.50" followed
        ''' by the summary list.
        ''' </summary>
        Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)

            If TotalInvoiceCount = 0 Then Exit Sub

            Dim s As String = ""

            If TotalInvoiceCount = 1 Then
                s = "One invoice has been exported"
            Else
                s = TotalInvoiceCount & " invoices have been exported"
            End If

            s &= " to MYOB, with a total value of " & TotalExportValue.ToString("$#,##0.00")
            s &= "<br/><br/><b>Invoice Summary</b><br/>" & InvoiceSummary.ToString

            Msg.Body &= s

        End Sub

        ''' <summary>
        ''' Same sentence as the notification but without the invoice summary, and an empty string
        ''' when nothing was counted.
        ''' </summary>
        Public Overrides Function GetHtmlForPopup() As String

            If TotalInvoiceCount = 0 Then Return ""

            Dim s As String = ""

            If TotalInvoiceCount = 1 Then
                s = "One invoice has been exported"
            Else
                s = TotalInvoiceCount & " invoices have been exported"
            End If

            s &= " to MYOB, with a total value of " & TotalExportValue.ToString("$#,##0.00")
            Return s

        End Function

        ''' <summary>
        ''' True once at least one invoice was counted in the latest run.
        ''' </summary>
        Public Overrides Function ResultsAreSignificant() As Boolean
            Return TotalInvoiceCount > 0
        End Function
    End Class

End Namespace
