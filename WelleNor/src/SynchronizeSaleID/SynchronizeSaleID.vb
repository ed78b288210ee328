' Matches invoices that a SQL Server database lists as pending against sale records in an ODBC
' database, then writes each matched SaleID back to SQL Server. _Transport checks both connection
' strings, opens both databases and turns every pending row into an Invoice whose StatusChanged
' messages reach the trace through OnInvoiceStatusChanged. It then looks up each invoice by
' number, memo and date, and calls MarkInvoiceAsExported only when exactly one sale matches.
' Missing and duplicate matches are collected during the loop and reported together afterwards.
' AbortRequested is checked between steps, and the outer Finally closes whichever connections were
' created.
Imports TorteTo
Imports WelleNor.Conversion
Imports SydaRa.DB

Namespace SynchronizeSaleID
    Public Class SynchronizeSaleID
        Inherits SynchronizeBase

        ''' <summary>
        ''' Trimmed at the start of _Transport; if it is empty, an error is traced and the run ends
        ''' before any connection is made.
        ''' </summary>
        Public MYOBConnectionString As String = ""
        ''' <summary>
        ''' Only sets the trace category of the missing-invoice report: True gives "error" and False
        ''' gives an empty category; the duplicate report is traced as "error" either way.
        ''' </summary>
        Public TreatMissingInvoicesAsError As Boolean = True
        ''' <summary>
        ''' Checked only after the ODBC string passes; it is trimmed the same way, and an empty
        ''' value also stops the run.
        ''' </summary>
        Public SqlConnectionString As String = ""
        ''' <summary>
        ''' Copied onto every Invoice right after Load, so each invoice carries the same prefix and
        ''' suffix as this instance.
        ''' </summary>
        Public InvoiceNumberPrefix As String = ""
        Public InvoiceNumberSuffix As String = ""

        Protected Overrides Sub _ClearCache()
        End Sub

        Protected Overrides Sub _Dispose()
        End Sub

        Protected Overrides Sub _Synchronize()
        End Sub

        ''' <summary>
        ''' All the synchronization happens here; the other overrides in this class have empty
        ''' bodies.
        ''' </summary>
        Protected Overrides Sub _Transport()
            Dim DuplicateInvoices As SydaRa.Text.StringBuilder
            Dim MissingInvoices As SydaRa.Text.StringBuilder
            Dim MyobDB As SydaRa.DB.ODBCDatabase = Nothing
            Dim SqlDB As SydaRa.DB.MSSqlServer = Nothing

            ' Entries are separated by new lines and reported once after all invoices are checked.
            MissingInvoices = New SydaRa.Text.StringBuilder(vbNewLine, 100, True)
            DuplicateInvoices = New SydaRa.Text.StringBuilder(vbNewLine, 100, True)

            Status = "Opening database connections"

            Trace.WriteLine("Opening database connections")

            ' Trimming first means a string of only spaces counts as missing.
            MYOBConnectionString = Trim(MYOBConnectionString)

            If MYOBConnectionString = "" Then
                Trace.WriteLine("No MYOB connection string has been specified", "error")
            Else

                SqlConnectionString = Trim(SqlConnectionString)

                If SqlConnectionString = "" Then
                    Trace.WriteLine("No SQL connection string has been specified", "error")
                Else

                    Try
                        ' The ODBC database is only constructed here; it is opened and closed once
                        ' per invoice inside the checking loop. This Exit Sub comes before the
                        ' outer Try, which is fine because SqlDB is still Nothing at this point.
                        MyobDB = New ODBCDatabase(MYOBConnectionString)
                    Catch ex As Exception
                        Dim msg As String = Invoice.ParseErrorMessage(ex.Message)
                        ' ParseErrorMessage may return an empty string, in which case the raw
                        ' exception text is traced instead.
                        If msg = "" Then msg = ex.Message
                        Trace.WriteLine(msg, "error")
                        Exit Sub
                    End Try

                    Try

                        If AbortRequested Then Exit Sub

                        Try
                            SqlDB = New SydaRa.DB.MSSqlServer(SqlConnectionString)
                            SqlDB.OpenConnection()
                        Catch ex As Exception
                            Trace.WriteLine("The SQL connection could not be opened (" & ex.Message & ")", "error")
                            ' Exiting inside the outer Try still runs its Finally, so any partly
                            ' created SqlDB and the unopened MyobDB are closed.
                            Exit Sub
                        End Try

                        If AbortRequested Then Exit Sub 'Included here as OpenConnection is a potentially time consuming method call

                        ' CommandType is left as Text and no parameters are added; SQL Server runs
                        ' a batch that starts with a procedure name as a call to that procedure.
                        Dim cmd As New SqlClient.SqlCommand("GetInvoicesPendingSaleID", SqlDB.DBConn)

                        Dim dt As DataTable = Database.GetDT(cmd)

                        If dt.Rows.Count = 0 Then
                            Trace.WriteLine("There are no invoices requiring synchronization back to the BRITEVIA database")
                            Exit Sub
                        End If

                        ' Every invoice is loaded before any lookup, so the checking pass knows
                        ' its total count for the progress percentage.
                        Dim Invoices As New ArrayList()

                        Dim NumRows As Integer = dt.Rows.Count
                        Dim RowCount As Integer = 0

                        Trace.WriteLine("")
                        Trace.WriteLine("Loading invoices...", "info")

                        For Each row As DataRow In dt.Rows

                            If AbortRequested Then Exit Sub

                            RowCount += 1

                            ' With 3 rows done out of 8, perc is 0.375, which the "P" format shows
                            ' as about 37.50 % in the current culture.
                            Dim perc As Double = RowCount / NumRows
                            Status = "Loading..." & perc.ToString("P")

                            Dim Inv As Invoice = New Invoice()
                            ' Routes the messages the invoice raises while loading to the trace.
                            AddHandler Inv.StatusChanged, AddressOf OnInvoiceStatusChanged
                            Inv.Load(SqlDB, row, True)

                            Inv.InvoiceNumberPrefix = Me.InvoiceNumberPrefix
                            Inv.InvoiceNumberSuffix = Me.InvoiceNumberSuffix

                            Invoices.Add(Inv)

                        Next

                        Trace.WriteLine("Loading complete", "info")

                        ' The counters are reset for the second pass; NumRows now counts the
                        ' loaded invoices, which equals the row count because an abort during
                        ' loading exits the method.
                        RowCount = 0
                        NumRows = Invoices.Count

                        Trace.WriteLine("")

                        'Compose note
                        If NumRows = 1 Then
                            Trace.WriteLine("Beginning synchronization (one invoice)...", "info")
                        Else
                            Trace.WriteLine("Beginning synchronization (" & NumRows & " invoices)...", "info")
                        End If

                        For Each Inv As Invoice In Invoices

                            If AbortRequested Then Exit Sub

                            RowCount += 1

                            Dim perc As Double = RowCount / NumRows
                            Status = "Checking..." & perc.ToString("P")

                            Dim NewMYOBSaleID As Integer = 0
                            Dim SkipUpdate As Boolean = False

                            Try

                                ' The connection is opened for each invoice and closed in the
                                ' Finally below, so a failed lookup does not leave it open for the
                                ' next invoice.
                                MyobDB.OpenConnection()

                                'First, check whether the invoice exists in MYOB
                                Dim InvNo As String = Inv.InvoiceNumber
                                Dim InvMemo As String = Inv.Memo
                                ' The date goes into the SQL text in "dd MMM yyyy" form, with a
                                ' culture-dependent month abbreviation. Number and memo are bound
                                ' to the ? markers, and ODBC binds those by position, so the two
                                ' AddWithValue calls must stay in this order; their names are not
                                ' used for matching.
                                Dim DateValue As String = Inv.SaleDate.ToString("dd MMM yyyy")
                                Dim sql As String = "select SaleID " & _
                                    "from Sales where InvoiceNumber=? and Memo=? and InvoiceDate='" & DateValue & "'"

                                Trace.WriteLine(sql)
                                Dim cmdFind As New Odbc.OdbcCommand(sql, MyobDB.DBConn)
                                cmdFind.Parameters.AddWithValue("@InvoiceNumber", InvNo)
                                cmdFind.Parameters.AddWithValue("@Memo", InvMemo)
                                Dim dtFind As New DataTable
                                Dim daFind As New Odbc.OdbcDataAdapter(cmdFind)
                                daFind.Fill(dtFind)

                                ' Only an exact single match is accepted. Zero matches go to
                                ' MissingInvoices, several go to DuplicateInvoices, and both leave
                                ' the invoice unmarked so it stays pending for the next run.
                                If dtFind.Rows.Count = 0 Then
                                    'Record could not be found
                                    MissingInvoices.Append(" - Invoice #" & InvNo & ", Memo/Claim #" & InvMemo & ", Invoice Date " & DateValue)
                                    SkipUpdate = True
                                ElseIf dtFind.Rows.Count > 1 Then
                                    'More than a single row exists!
                                    DuplicateInvoices.Append(" - Invoice #" & InvNo & ", Memo/Claim #" & InvMemo & ", Invoice Date " & DateValue & " (" & dtFind.Rows.Count & " duplicates)")
                                    SkipUpdate = True
                                Else
                                    ' Only reached with exactly one row, so this SaleID is
                                    ' unambiguous.
                                    NewMYOBSaleID = SydaRa.Conversion.ToInteger(dtFind.Rows(0)("SaleID"))
                                    SkipUpdate = False
                                End If

                            Catch ex As Exception
                                ' Any failure, including OpenConnection, skips the update so the
                                ' invoice stays pending; the error is traced only when
                                ' ParseErrorMessage returns a non-empty message, otherwise the
                                ' invoice is passed over without a trace entry.
                                SkipUpdate = True
                                Dim msg As String = Invoice.ParseErrorMessage(ex.Message)
                                If msg <> "" Then Trace.WriteLine("The new MYOB invoice number could not be obtained (" & msg & ") and your BRITEVIA copy will not have reverse updates available", "error")
                            Finally
                                MyobDB.CloseConnection()
                            End Try

                            ' The update runs on the SQL connection that has stayed open since
                            ' before the loading pass.
                            If Not SkipUpdate Then
                                Try
                                    'Now, do the update
                                    Dim cmdUpdate = New SqlClient.SqlCommand("MarkInvoiceAsExported", SqlDB.DBConn)
                                    cmdUpdate.CommandType = CommandType.StoredProcedure
                                    cmdUpdate.Parameters.AddWithValue("@InvoiceID", Inv.InvoiceID)
                                    cmdUpdate.Parameters.AddWithValue("@IsExported", True)
                                    ' Writing the SaleID together with IsExported is what removes
                                    ' the invoice from the pending list on later runs.
                                    cmdUpdate.Parameters.AddWithValue("@MYOBSaleID", NewMYOBSaleID)
                                    cmdUpdate.ExecuteNonQuery()
                                    Trace.WriteLine("Invoice successfully synchronized - the new MYOB Sale ID is " & NewMYOBSaleID)
                                Catch ex As Exception
                                    ' A failure here is traced and the loop carries on with the
                                    ' next invoice; the message gives the InvoiceID and SaleID
                                    ' needed to mark the invoice by hand.
                                    Trace.WriteLine("The invoice could not be synchronized back to the BRITEVIA database (" & ex.Message & "). Please manually mark this invoice #" & Inv.InvoiceID & " with SaleID #" & NewMYOBSaleID & ", otherwise a duplicate copy may be made the next time this synchronization runs", "error")
                                End Try
                            End If

                            Trace.WriteLine("")

                        Next

                        ' IIf returns Object, so ToText turns the chosen value back into a string
                        ' for use as the trace category.
                        Dim errSeverity As String = SydaRa.Conversion.ToText(IIf(TreatMissingInvoicesAsError, "error", ""))

                        ' This report is traced only after every invoice has been checked, so one
                        ' list covers the whole run.
                        If MissingInvoices.Length > 0 Then Trace.WriteLine("The following invoices have been exported but could not be verified in MYOB:" & vbNewLine & MissingInvoices.ToString() & vbNewLine & "To resolve this error you must a) try to find the invoice in MYOB and work out why its values do not correspond to the expected values above; b) if you cannot find the invoice in MYOB, you need to export it again by opening up the invoice in the BRITEVIA Client Management Database and UNCHECKING the Exported box.", errSeverity)
                        If DuplicateInvoices.Length > 0 Then Trace.WriteLine("The following invoices appear to have duplicates in MYOB: " & vbNewLine & DuplicateInvoices.ToString() & vbNewLine & "Please find and modify the invoices in MYOB to ensure that there is a single unique invoice number for each.", "error")

                    Catch ex As Exception
                        ' Catches anything not handled above, for example a failure in GetDT or
                        ' Invoice.Load, and traces the full exception text.
                        Trace.WriteLine("An unknown exception has arisen: " & ex.ToString(), "error")
                    Finally
                        ' This also runs on every Exit Sub taken inside the Try, including the
                        ' abort checks, so both connections are closed on each of those paths.
                        If Not MyobDB Is Nothing Then MyobDB.CloseConnection()
                        If Not SqlDB Is Nothing Then SqlDB.CloseConnection()
                    End Try

                End If

            End If

        End Sub

        Private Sub OnInvoiceStatusChanged(ByVal Msg As String)
            ' Passes the message to the trace with no category.
            Trace.WriteLine(Msg)
        End Sub

        Public Overrides Function CheckSettings() As String

        End Function

        Public Overrides Function GetSettingsControl() As SettingsControlBase
            ' The settings control receives this instance, through which it can reach the public
            ' connection and prefix fields.
            Return New SettingsControl(Me)
        End Function

        Public Overrides Sub Initialize()
        End Sub

        Public Overrides ReadOnly Property SynchDescription() As String
            Get
                Return "Synchronizes information between MYOB Premier, and the BRITEVIA Client Management System"
            End Get
        End Property

        Public Overrides ReadOnly Property SynchName() As String
            Get
                Return "MYOB-BRITEVIA Sale Information Synchronization"
            End Get
        End Property

        Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
        End Sub

        Public Overrides Function GetHtmlForPopup() As String

        End Function

        Public Overrides Function ResultsAreSignificant() As Boolean

        End Function
    End Class
End Namespace
