' Describes one QuickBooks-to-database mapping: the qbXML request to send, the key and data
' columns, and an optional parser that reshapes the reply. RequestQuickBooksData opens a
' request-processor connection and a session on a company file, then sends RequestXML. It ends the
' session and closes the connection in Finally blocks, then runs the response through the parser
' whose ShortName equals CustomFormatterClassName. TableName derives the destination table from
' Name, and Fields lists the data columns. Mappings can be saved to and loaded from .qbmt template
' files, and Clone copies a mapping shallowly.
Imports System.IO
Imports System.Text.RegularExpressions
Imports SydaRa.DB.DBInspector.DBEntities
Imports QBXMLRPLib
Imports QuickBooksSynchLibrary.QbXmlParsers

<Serializable()> Public Class QbXmlMapping
   Implements System.ICloneable

   Private _Name As String = ""
   Public RequestXML As String = ""
   Public QueryMonthlyFrom As Date = Nothing
   Public [Where] As String
   <System.Xml.Serialization.XmlElement(GetType(Column))> Public PrimaryKeys As New ArrayList
   <System.Xml.Serialization.XmlElement(GetType(Column))> Public Columns As New ArrayList
   Public QuickBooksTable As String = ""
   Public CustomFormatterClassName As String = ""

   Public Property Name() As String
      Get
         Return _Name
      End Get
      Set(ByVal Value As String)
         _Name = Value
      End Set
   End Property

   ''' <summary>
   ''' Joins the names of Columns, not PrimaryKeys, using the builder created with a comma;
   ''' CreateMappingsInDatabase rejects a mapping whose list comes out empty.
   ''' </summary>
   Public ReadOnly Property Fields() As String
      Get
         Dim FieldList As New SydaRa.Text.StringBuilder(",", 100, True)
         Dim Col As Column
         For Each Col In Columns
            FieldList.Append(Col.Name(False))
         Next
         Return FieldList.ToString
      End Get
   End Property

   ''' <summary>
   ''' Prefixes QB_ to Name with every non-alphanumeric character removed, so "Sales Receipt #2"
   ''' gives "QB_SalesReceipt2"; an empty Name yields an empty table name.
   ''' </summary>
   Public ReadOnly Property TableName() As String
      Get
         If Name <> "" Then
            Return "QB_" & Regex.Replace(Name, "[^a-zA-Z0-9]", "")
         End If
         Return ""
      End Get
   End Property

   ''' <summary>
   ''' Templates live in data\QuickBooksMappingTemplates under the parent of the executable's
   ''' folder, and missing folders are created.
   ''' </summary>
   Private Shared Function MappingTemplateDirectory() As DirectoryInfo
      Dim CurrentDir As New DirectoryInfo(System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Application.ExecutablePath)))
      CurrentDir = CurrentDir.Parent

      If CurrentDir.GetDirectories("data").Length = 0 Then
         CurrentDir.CreateSubdirectory("data")
      End If
      ' The folder is looked up again after creation so that CurrentDir refers to the child
      ' directory.
      CurrentDir = CurrentDir.GetDirectories("data")(0)

      If CurrentDir.GetDirectories("QuickBooksMappingTemplates").Length = 0 Then
         Call CurrentDir.CreateSubdirectory("QuickBooksMappingTemplates")
      End If
      CurrentDir = CurrentDir.GetDirectories("QuickBooksMappingTemplates")(0)

      Return CurrentDir
   End Function

   Public Shared Sub SaveMappingTemplate(ByVal Map As QbXmlMapping)
      ' The file name is Name plus .qbmt, so two mappings with the same Name target the same file.
      Call SydaRa.Objects.Serialization.SaveObjectToDisk(Map, System.IO.Path.Combine(MappingTemplateDirectory.FullName, Map.Name & ".qbmt"), "data")
   End Sub

   Public Shared Function GetMappingTemplates() As ArrayList
      Dim Maps As New ArrayList
      Dim File As FileInfo
      For Each File In MappingTemplateDirectory.GetFiles("*.qbmt")
         ' A template that fails to load is logged and skipped, so the list may hold fewer maps
         ' than there are files.
         Try
            Dim Map As QbXmlMapping = DirectCast(SydaRa.Objects.Serialization.LoadObjectFromDisk(GetType(QbXmlMapping), File.FullName, "data"), QbXmlMapping)
            Maps.Add(Map)
         Catch Ex As Exception
            Trace.WriteLine("The QuickBooks mapping template at '" & File.FullName & "' could not be loaded: " & Ex.Message, "info")
         End Try
      Next
      Return Maps
   End Function

   Public Function RequestQuickBooksData(ByVal PathToQuickBooksFile As String) As String
      Dim Response As String = ""
      Dim RequestProcessor As IRequestProcessor2
      Try
         RequestProcessor = New RequestProcessorClass
      Catch Ex As Exception
         Throw New Exception("The system could not connect to the QuickBooks Request Processor: " & Ex.ToString)
      End Try
      ' OpenConnection sits outside the Try below, so if it fails the exception is thrown before
      ' CloseConnection is reached.
      Try
         Call RequestProcessor.OpenConnection("", "Data Transport Agent")
      Catch Ex As Exception
         Throw New Exception("The system could not open a connection to the QuickBooks Request Processor: " & Ex.Message)
      End Try

      Try
         Dim Ticket As String
         ' Opens the company file without asking for a particular file mode.
         Ticket = RequestProcessor.BeginSession(PathToQuickBooksFile, QBFileMode.qbFileOpenDoNotCare)
         Try
            Response = RequestProcessor.ProcessRequest(Ticket, Me.RequestXML)
         Finally
            Call RequestProcessor.EndSession(Ticket)
         End Try

      Finally
         If Not IsNothing(RequestProcessor) Then
            Call RequestProcessor.CloseConnection()
         End If
      End Try

      ' Only the first parser whose ShortName matches is applied; with no match, the raw qbXML
      ' response is returned unchanged.
      If CustomFormatterClassName <> "" Then
         For Each Parser As QbXmlParserBase In QbXmlParserBase.GetAllParserTypes()
            If CustomFormatterClassName = Parser.ShortName Then
               Response = Parser.Parse(Response)
               Exit For
            End If
         Next
      End If
      Return Response
   End Function

   ''' <summary>
   ''' MemberwiseClone is shallow: the clone shares the PrimaryKeys and Columns ArrayList instances,
   ''' so adding a column to one also changes the other.
   ''' </summary>
   Public Function Clone() As Object Implements System.ICloneable.Clone
      Return Me.MemberwiseClone()
   End Function
End Class
