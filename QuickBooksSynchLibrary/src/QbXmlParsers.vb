Namespace Global.QuickBooksSynchLibrary.QbXmlParsers

    ''' <summary>
    ''' A custom formatter of a mapping: it rewrites the QuickBooks response before the response is
    ''' read into tables. A mapping names its formatter by ShortName.
    ''' </summary>
    Public MustInherit Class QbXmlParserBase

        Public MustOverride ReadOnly Property ShortName() As String

        Public MustOverride Function Parse(ByVal Response As String) As String

        ''' <summary>
        ''' One instance of each formatter in this library.
        ''' </summary>
        Public Shared Function GetAllParserTypes() As ArrayList
            Dim Ret As New ArrayList
            For Each T As Type In GetType(QbXmlParserBase).Assembly.GetTypes
                If T.IsSubclassOf(GetType(QbXmlParserBase)) AndAlso Not T.IsAbstract Then
                    Ret.Add(Activator.CreateInstance(T))
                End If
            Next
            Return Ret
        End Function

    End Class

    ''' <summary>
    ''' Moves the fields of each single aggregate of a record (an address, a reference) up into the
    ''' record, named Aggregate_Field, so that they become columns of the record's table instead of a
    ''' table of their own. For example CustomerRet/BillAddress/City becomes CustomerRet/BillAddress_City.
    ''' Aggregates that repeat within a record (lines) are left as they are.
    ''' </summary>
    Public Class FlattenAggregatesParser
        Inherits QbXmlParserBase

        Public Overrides ReadOnly Property ShortName() As String
            Get
                Return "Flatten aggregates"
            End Get
        End Property

        Public Overrides Function Parse(ByVal Response As String) As String
            Dim Doc As New System.Xml.XmlDocument
            Doc.LoadXml(Response)
            For Each Rs As System.Xml.XmlNode In Doc.SelectNodes("/QBXML/QBXMLMsgsRs/*")
                For Each Ret As System.Xml.XmlNode In Rs.ChildNodes
                    If Ret.NodeType = System.Xml.XmlNodeType.Element Then Flatten(CType(Ret, System.Xml.XmlElement))
                Next
            Next
            Return Doc.OuterXml
        End Function

        Private Sub Flatten(ByVal Record As System.Xml.XmlElement)
            Dim Aggregates As New List(Of System.Xml.XmlElement)
            For Each Child As System.Xml.XmlElement In Record.SelectNodes("*")
                Aggregates.Add(Child)
            Next
            For Each Aggregate As System.Xml.XmlElement In Aggregates
                If Aggregate.SelectNodes("*").Count = 0 OrElse Record.SelectNodes(Aggregate.Name).Count > 1 Then Continue For
                Flatten(Aggregate)
                If Aggregate.SelectNodes("*/*").Count > 0 Then Continue For
                For Each Field As System.Xml.XmlElement In Aggregate.SelectNodes("*")
                    Dim Flat As System.Xml.XmlElement = Record.OwnerDocument.CreateElement(Aggregate.Name & "_" & Field.Name)
                    Flat.InnerText = Field.InnerText
                    Record.InsertBefore(Flat, Aggregate)
                Next
                Record.RemoveChild(Aggregate)
            Next
        End Sub

    End Class

End Namespace
