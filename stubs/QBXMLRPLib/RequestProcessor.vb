' Stand-in for the QuickBooks request processor (the COM library QBXMLRPLib, bound early as
' RequestProcessorClass used through IRequestProcessor2), which needs QuickBooks on Windows. The
' company file it opens is a small XML store of records: each child element of the root is one
' record, named by its type (Customer, Invoice, ...), with the record's fields as its child elements.
' It answers each qbXML query request <XQueryRq> with the records of type X, as <XRet> elements in
' the qbXML response QBXML/QBXMLMsgsRs/<XQueryRs statusCode=...>.
Namespace QBXMLRPLib

    ''' <summary>How a session opens the company file (the callers leave it to QuickBooks).</summary>
    Public Enum QBFileMode
        ''' <summary>
        ''' Only this mode is defined here. QuickBooks also has single-user and multi-user open
        ''' modes (0 and 1).
        ''' </summary>
        qbFileOpenDoNotCare = 2
    End Enum

    Public Interface IRequestProcessor2
        Sub OpenConnection(ByVal AppID As String, ByVal AppName As String)
        Function BeginSession(ByVal QBFileName As String, ByVal ReqFileMode As QBFileMode) As String
        Function ProcessRequest(ByVal Ticket As String, ByVal InputRequest As String) As String
        Sub EndSession(ByVal Ticket As String)
        Sub CloseConnection()
    End Interface

    Public Class RequestProcessorClass
        Implements IRequestProcessor2

        Private Const DATE_FORMAT As String = "yyyy-MM-dd"

        Private Connected As Boolean = False
        Private SessionTicket As String = ""
        Private Company As System.Xml.XmlDocument

        Public Sub OpenConnection(ByVal AppID As String, ByVal AppName As String) Implements IRequestProcessor2.OpenConnection
            ' AppID and AppName are ignored here. QuickBooks uses them to identify the application
            ' and ask the user to authorize it.
            Connected = True
        End Sub

        ''' <summary>
        ''' Opens the company file and returns the ticket that the requests of this session carry.
        ''' </summary>
        Public Function BeginSession(ByVal QBFileName As String, ByVal ReqFileMode As QBFileMode) As String Implements IRequestProcessor2.BeginSession
            If Not Connected Then Throw New InvalidOperationException("A connection to QuickBooks has not been opened")
            If SessionTicket <> "" Then Throw New InvalidOperationException("A QuickBooks session is already open")
            ' An empty file name throws here. QuickBooks instead uses the company file that is
            ' already open in it.
            If QBFileName = "" OrElse Not System.IO.File.Exists(QBFileName) Then
                Throw New System.IO.FileNotFoundException("Could not find the QuickBooks company file '" & QBFileName & "'", QBFileName)
            End If
            Dim Doc As New System.Xml.XmlDocument
            Try
                Doc.Load(QBFileName)
            Catch ex As System.Xml.XmlException
                Throw New InvalidOperationException("The file '" & QBFileName & "' could not be opened as a QuickBooks company file (" & ex.Message & ")")
            End Try
            Company = Doc
            SessionTicket = Guid.NewGuid.ToString("B")
            Return SessionTicket
        End Function

        Public Function ProcessRequest(ByVal Ticket As String, ByVal InputRequest As String) As String Implements IRequestProcessor2.ProcessRequest
            CheckTicket(Ticket)
            Dim Request As New System.Xml.XmlDocument
            Try
                Request.LoadXml(InputRequest)
            Catch ex As System.Xml.XmlException
                Throw New ArgumentException("QuickBooks found an error when parsing the provided XML text stream (" & ex.Message & ")")
            End Try
            Dim Messages As System.Xml.XmlNode = Request.SelectSingleNode("/QBXML/QBXMLMsgsRq")
            If Messages Is Nothing Then Throw New ArgumentException("QuickBooks found an error when parsing the provided XML text stream (QBXML/QBXMLMsgsRq is missing)")

            Dim Response As New System.Xml.XmlDocument
            Response.AppendChild(Response.CreateXmlDeclaration("1.0", Nothing, Nothing))
            Dim ResponseMessages As System.Xml.XmlNode = Response.AppendChild(Response.CreateElement("QBXML")).AppendChild(Response.CreateElement("QBXMLMsgsRs"))
            For Each Rq As System.Xml.XmlNode In Messages.ChildNodes
                If Rq.NodeType = System.Xml.XmlNodeType.Element Then ResponseMessages.AppendChild(Answer(CType(Rq, System.Xml.XmlElement), Response))
            Next
            Return Response.OuterXml
        End Function

        Public Sub EndSession(ByVal Ticket As String) Implements IRequestProcessor2.EndSession
            CheckTicket(Ticket)
            SessionTicket = ""
            Company = Nothing
        End Sub

        Public Sub CloseConnection() Implements IRequestProcessor2.CloseConnection
            SessionTicket = ""
            Company = Nothing
            Connected = False
        End Sub

        Private Sub CheckTicket(ByVal Ticket As String)
            If SessionTicket = "" OrElse Ticket <> SessionTicket Then Throw New InvalidOperationException("The ticket does not belong to an open QuickBooks session")
        End Sub

        ''' <summary>
        ''' The response to one request. A query lists the records of its type; FromReportDate and
        ''' ToReportDate, where given, keep only the records whose TxnDate lies between them (both days
        ''' included). An empty date element sets no bound.
        ''' </summary>
        Private Function Answer(ByVal Rq As System.Xml.XmlElement, ByVal Response As System.Xml.XmlDocument) As System.Xml.XmlElement
            If Not Rq.Name.EndsWith("Rq") Then Throw New ArgumentException("QuickBooks found an error when parsing the provided XML text stream (unknown element " & Rq.Name & ")")
            Dim Rs As System.Xml.XmlElement = Response.CreateElement(Rq.Name.Substring(0, Rq.Name.Length - 2) & "Rs")
            If Rq.HasAttribute("requestID") Then Rs.SetAttribute("requestID", Rq.GetAttribute("requestID"))
            ' Add, modify and other non-query requests get status 3250 here. QuickBooks would
            ' carry them out.
            If Not Rq.Name.EndsWith("QueryRq") Then
                SetStatus(Rs, "3250", "Error", "The request processor answers query requests only")
                Return Rs
            End If

            ' Only the two report dates filter a query here. Other query filters, such as
            ' MaxReturned, are ignored, whereas QuickBooks applies them.
            Dim RecordType As String = Rq.Name.Substring(0, Rq.Name.Length - "QueryRq".Length)
            Dim FromDate As Date = ReadDate(Rq, "FromReportDate", Date.MinValue)
            Dim ToDate As Date = ReadDate(Rq, "ToReportDate", Date.MaxValue)
            Dim Bounded As Boolean = FromDate <> Date.MinValue OrElse ToDate <> Date.MaxValue

            For Each Record As System.Xml.XmlNode In Company.DocumentElement.ChildNodes
                If Record.NodeType <> System.Xml.XmlNodeType.Element OrElse Record.Name <> RecordType Then Continue For
                If Bounded Then
                    Dim TxnDate As Date
                    Dim TxnDateNode As System.Xml.XmlNode = Record.Item("TxnDate")
                    If TxnDateNode Is Nothing OrElse Not Date.TryParseExact(TxnDateNode.InnerText, DATE_FORMAT, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, TxnDate) Then Continue For
                    If TxnDate < FromDate OrElse TxnDate > ToDate Then Continue For
                End If
                Dim Ret As System.Xml.XmlElement = Response.CreateElement(RecordType & "Ret")
                For Each Field As System.Xml.XmlNode In Record.ChildNodes
                    Ret.AppendChild(Response.ImportNode(Field, True))
                Next
                Rs.AppendChild(Ret)
            Next

            If Rs.HasChildNodes Then
                SetStatus(Rs, "0", "Info", "Status OK")
            Else
                SetStatus(Rs, "1", "Info", "A query request did not find a matching object in QuickBooks")
            End If
            Return Rs
        End Function

        Private Shared Function ReadDate(ByVal Rq As System.Xml.XmlElement, ByVal ElementName As String, ByVal Unbounded As Date) As Date
            Dim Nodes As System.Xml.XmlNodeList = Rq.GetElementsByTagName(ElementName)
            If Nodes.Count = 0 OrElse Nodes(0).InnerText = "" Then Return Unbounded
            Dim Value As Date
            If Not Date.TryParseExact(Nodes(0).InnerText, DATE_FORMAT, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Value) Then
                Throw New ArgumentException("QuickBooks found an error when parsing the provided XML text stream (" & ElementName & " '" & Nodes(0).InnerText & "' is not a date)")
            End If
            Return Value
        End Function

        Private Shared Sub SetStatus(ByVal Rs As System.Xml.XmlElement, ByVal Code As String, ByVal Severity As String, ByVal Message As String)
            Rs.SetAttribute("statusCode", Code)
            Rs.SetAttribute("statusSeverity", Severity)
            Rs.SetAttribute("statusMessage", Message)
        End Sub

    End Class

End Namespace
