' Runs one SQL query against a database whose driver is picked by a type name, then turns every
' returned result set into tab-separated text and an HTML table. _Transport does the work and
' fills RecordsAffected, HTML and the private Result. AppendNotification and GetHtmlForPopup read
' those values to build messages. CleanUp then copies Result into LastResult, and
' ResultsAreSignificant compares the two, so it reports a change only when it is called before
' CleanUp.
Imports TorteTo
Imports SydaRa.Text
Imports SydaRaDBSynchInterface
Imports SydaRa.IO
Imports System.Data.SqlClient
Imports SydaRa.DB
Imports SydaRa

Namespace QueryDatabase
Public Class QueryDatabase
	Inherits SynchronizeBase

#Region " Fields "

	''' <summary>
	''' These settings are read by _Transport. ConnectionString and SQL are trimmed in place by both
	''' _Transport and CheckSettings, so the stored values lose their surrounding whitespace.
	''' </summary>
	Public ConnectionString As String = ""
	Public SQL As String = ""
	Public TimeoutSeconds As Integer = 30

	''' <summary>
	''' Text of the last run that returned rows, compared with LastResult. _Transport never resets
	''' it on an early exit, so a failed or aborted run keeps the previous text.
	''' </summary>
	Private Result As String = ""
	Public DatabaseConnectionType As String = ""
    Public RecordsAffected As Integer = 0
    Public LastResult As String = ""
    Private HTML As String = ""

	''' <summary>
	''' Raw data from the last query. It is excluded from XML serialization and set to Nothing at
	''' the start of every _Transport.
	''' </summary>
	<System.Xml.Serialization.XmlIgnore()> Public ResultDataSet As DataSet = Nothing

#End Region

#Region " Methods "

	''' <summary>
	''' Result is left untouched here, so after a clear ResultsAreSignificant compares the old
	''' Result against an empty LastResult.
	''' </summary>
	Protected Overrides Sub _ClearCache()
		HTML = ""
        LastResult = ""
		RecordsAffected = 0
	End Sub

    Protected Overrides Sub _Synchronize()

	End Sub

	Public Overrides Sub Initialize()

	End Sub

    Protected Overrides Sub _Dispose()

	End Sub

	''' <summary>
	''' The steps run in a fixed order: validate the three settings, open the connection, run the
	''' query, count the rows, then render the text and HTML. Each failure logs a trace error and
	''' exits, leaving the remaining outputs at their reset values.
	''' </summary>
	Protected Overrides Sub _Transport()

		' Set the result to nothing to begin
		RecordsAffected = 0
		HTML = ""
		ResultDataSet = Nothing

		' Declared outside the Try so that the Finally block can close it, and any Exit Sub inside
		' the Try still reaches that Finally.
		Dim Database As BaseDatabase = Nothing

        ' Ensure a connection string has been specified
        ConnectionString = Trim(ConnectionString)
        If ConnectionString = "" Then
            Trace.WriteLine("No SQL connection string has been specified", "error")
            Exit Sub
        End If

        ' Ensure SQL has been included
        SQL = Trim(SQL)
        If SQL = "" Then
            Trace.WriteLine("No SQL query has been specified", "error")
            Exit Sub
        End If

        ' Ensure a connection type has been specified
        DatabaseConnectionType = Trim(DatabaseConnectionType)
        If DatabaseConnectionType = "" Then
            Trace.WriteLine("No database connection type has been specified", "error")
            Exit Sub
        End If

        Try

            ' Open a connection to the database
            Try
                Status = "Opening database connections"
                Trace.WriteLine("Opening database connections")
                Database = BaseDatabase.CreateInstance(DatabaseConnectionType)
                ' CreateInstance yields Nothing for an unmatched type name. Throwing here sends
                ' the case to the Catch below, which logs the message and exits.
                If Database Is Nothing Then Throw New Exception("There is no database type matching the requested '" & DatabaseConnectionType & "'")

                Database.CommandTimeout = TimeoutSeconds
                Database.ConnectionString = ConnectionString
                Database.OpenConnection()
            Catch ex As Exception
                Trace.WriteLine("The SQL connection could not be opened (" & ex.Message & ")", "error")
                Exit Sub
            End Try

            ' Abort is checked between stages and per row. An abort leaves RecordsAffected partly
            ' counted and HTML empty.
            If AbortRequested Then Exit Sub

            Dim Seconds As Long = 0
            Try
                Trace.WriteLine("Executing...")
                Status = "Executing"
                ' Execute the SQL and retrieve the results
                Dim ExecutionStart As Date = Date.Now
                ResultDataSet = Database.GetDS(SQL)
                ' A 2.5-second query reports 2 seconds and one under a second reports 0. A
                ' negative difference, as when the clock moves back, matches no branch and logs
                ' nothing.
                Seconds = DateDiff(DateInterval.Second, ExecutionStart, Date.Now)
                If Seconds = 1 Then
                    Trace.WriteLine("Execution completed in one second")
                ElseIf Seconds > 1 Then
                    Trace.WriteLine("Execution completed in " & Seconds & " seconds")
                ElseIf Seconds = 0 Then
                    Trace.WriteLine("Execution completed in less than one second")
                End If
            Catch ex As Exception
                Trace.WriteLine("SQL failed: " & ex.Message & ". The SQL was: " & SQL, "error")
                Exit Sub
            End Try

            ' Work out how many records were returned in total
            For Each dt As DataTable In ResultDataSet.Tables
                If AbortRequested Then Exit Sub
                RecordsAffected += dt.Rows.Count
            Next

            ' Add in a nice message
            If RecordsAffected = 0 Then
                Trace.WriteLine("No records were returned")
                Result = ""
                Exit Sub
            End If

            ' Some records were found - let's find out how many tables were returned
            Dim NumTables As Integer = ResultDataSet.Tables.Count
            Dim Tables As String = ""
            If NumTables = 1 Then
                Tables = "one result set"
            Else
                Tables = NumTables & " result sets"
            End If

            ' Display a progress message
            If RecordsAffected = 1 Then
                Trace.WriteLine("One record has been returned over " & Tables)
            Else
                Trace.WriteLine(RecordsAffected & " records were returned over " & Tables)
            End If

            ' Loop through the records returned
            Dim RecordsProcessed As Integer = 0
            Dim SB As New SydaRa.Text.StringBuilder(vbCrLf & vbCrLf, 100, True)

            ' Show a progress status
            Trace.WriteLine("Processing")

            Dim SBHTML As New System.Text.StringBuilder(5000)

            For Each Table As DataTable In ResultDataSet.Tables
                If AbortRequested Then Exit Sub

                SBHTML.Append("<table cellspacing=0 style=""font-face:tahoma arial;font-size:10px"">")

                ' Start a new table
                Dim SB2 As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
                Dim Row As Integer = 0

                ' Create the 'headers'
                Dim RowBuilder As New SydaRa.Text.StringBuilder(vbTab, 100, True)
                SBHTML.Append("<tr style=""font-weight:bold;background-color:#cccccc"" valign=top>")

                For Row = 0 To Table.Columns.Count - 1
                    ' Insert a space before each run of capitals, so that "NIC" stays together
                    Dim FixedName As String = System.Text.RegularExpressions.Regex.Replace(SydaRa.Conversion.ToText(Table.Columns(Row).ColumnName), "[A-Z]+", " ${0}").Trim
                    RowBuilder.Append(FixedName)
                    SBHTML.Append("<td>" & System.Net.WebUtility.HtmlEncode(FixedName) & "</td>")
                Next

                SBHTML.Append("</tr>")

                ' Move to the output
                SB2.Append(RowBuilder.ToString)

                ' Loop through each record
                For Each Rec As DataRow In Table.Rows
                    If AbortRequested Then Exit Sub

                    RecordsProcessed += 1
                    ' The counter runs across all tables, so 3 rows done out of 12 shows as 25
                    ' percent.
                    Dim PercentageComplete As Double = RecordsProcessed / RecordsAffected
                    Status = "Processing " & PercentageComplete.ToString("P")

                    ' Build up an output string
                    RowBuilder = New SydaRa.Text.StringBuilder(vbTab, 100, True)
                    SBHTML.Append("<tr valign=top>")

                    For Row = 0 To Table.Columns.Count - 1
                        Dim Value As String = SydaRa.Conversion.ToText(Rec(Row))
                        RowBuilder.Append(Value)
                        ' Striping uses the global RecordsProcessed rather than a per-table row
                        ' number. Even rows get #eeeeee and odd rows #ffffff, and the alternation
                        ' carries on from one table into the next.
                        SBHTML.Append("<td style=""background-color:" & SydaRa.Conversion.ToText(IIf(RecordsProcessed Mod 2 = 0, "#eeeeee", "#ffffff")) & """>" & System.Net.WebUtility.HtmlEncode(Value) & "</td>")
                    Next

                    SBHTML.Append("</tr>")

                    ' Move to the output
                    SB2.Append(RowBuilder.ToString)
                Next

                SB.Append(SB2.ToString)
                SBHTML.Append("</table><br/><br/>")
            Next

            ' HTML is assigned only after every table has been rendered, so an abort partway
            ' through leaves it empty.
            HTML = SBHTML.ToString

            Trace.WriteLine("Processing complete")

            Result = SB.ToString
            Trace.WriteLine(Result)
        Catch ex As Exception
            Trace.WriteLine("An unknown exception has arisen: " & ex.ToString, "error")
        Finally

            ' This also runs when OpenConnection itself threw, because Database was already
            ' created by then.
            If Not Database Is Nothing Then
                'make sure we close the connection to the database
                Database.CloseConnection()
            End If
        End Try
    End Sub

	''' <summary>
	''' Returns the problems found, one appended per failed check. DatabaseConnectionType is checked
	''' only in _Transport.
	''' </summary>
	Public Overrides Function CheckSettings() As String
		Dim Problems As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)

		' Check for a SQL query
		SQL = Trim(SQL)
		If SQL = "" Then Problems.Append("No SQL has been specified")

		' Ensure a connection string has been specified
		ConnectionString = Trim(ConnectionString)
		If ConnectionString = "" Then Problems.Append("Please specify a connection string")

		Return Problems.ToString
	End Function

    Public Overrides Function GetSettingsControl() As SettingsControlBase
        Dim sc As New SettingsControl()
        sc.SynchToEdit = Me
        Return sc
    End Function

    Public Overrides ReadOnly Property SynchDescription() As String
        Get
            Return "Executes the specified SQL string against the specified database"
        End Get
    End Property

    Public Overrides ReadOnly Property SynchName() As String
        Get
            Return "Execute SQL"
        End Get
    End Property

    ''' <summary>
    ''' The count text always comes first, and the break plus HTML are appended even when HTML is
    ''' empty.
    ''' </summary>
    Public Overrides Sub AppendNotification(ByRef Msg As System.Net.Mail.MailMessage)
        ' Add a nice message body
        Select Case RecordsAffected
            Case 0
                Msg.Body &= "No records were returned"
            Case 1
                Msg.Body &= "One record was returned"
            Case Else
                Msg.Body &= RecordsAffected & " records were returned"
        End Select

        ' And add in the HTML
        Msg.Body &= "<br/><br/>" & HTML

    End Sub

    Public Overrides Sub CleanUp()
        ' If a new result has been found then we need to consider is for notification purposes
        If Me.LastResult <> Me.Result Then Me.UserHasAcknowledgedResult = False

        ' Finally set the last result to be the current result
        Me.LastResult = Me.Result
    End Sub

    Public Overrides Function GetHtmlForPopup() As String
        ' Setup any HTML for the popup
        Dim HTML As String = ""
        Select Case Me.RecordsAffected
            Case 0
                HTML = "No records were returned"
            Case 1
                HTML = "One record was returned"
            Case Else
                HTML = Me.RecordsAffected & " records were returned"
        End Select
        If Me.HTML <> "" Then HTML &= "<br/><br/>" & Me.HTML

        ' And return the HTML
        Return HTML
    End Function

    Public Overrides Function ResultsAreSignificant() As Boolean
        ' This is true after a run that changed Result, until CleanUp makes the two values equal.
        Return (Me.Result <> Me.LastResult)
    End Function

#End Region

End Class
End Namespace
