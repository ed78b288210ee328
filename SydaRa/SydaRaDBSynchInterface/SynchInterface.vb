Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace SydaRaDBSynchInterface
    ''' <summary>
    ''' The column list that CreateDatabaseStructure sends to the web service.
    ''' </summary>
    <XmlInclude(GetType(SydaRa.DB.DBInspector.DBEntities.Column))>
    Public Class DBEntityArraylist
        Inherits ArrayList
    End Class
End Namespace

Namespace SydaRaDBSynchInterface.DBSynchServer
    ''' <summary>
    ''' What the web service and the other transfer services answer.
    ''' </summary>
    <XmlType([Namespace]:=SynchInterface.ServiceNamespace)>
    Public Class SynchReturn
        ''' <summary>
        ''' Every method of SynchInterface returns one of these. IsNonRecoverableServerError is a
        ''' separate flag from Success, not a value derived from it.
        ''' </summary>
        Public Success As Boolean
        Public Message As String
        Public IsNonRecoverableServerError As Boolean
    End Class

    ''' <summary>
    ''' The SOAP client of the Data Transport Agent web service. Its address is the transport's own setting (Url).
    ''' </summary>
    <WebServiceBinding(Name:="SynchInterfaceSoap", [Namespace]:=SynchInterface.ServiceNamespace)>
    Public Class SynchInterface
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' This one namespace is used by the binding, by every SOAP action and request/response
        ''' namespace, and by SynchReturn's XmlType. It must match the service, or calls fail or
        ''' their replies do not deserialize.
        ''' </summary>
        Public Const ServiceNamespace As String = "http://tempuri.org/"

        <SoapDocumentMethod(ServiceNamespace & "UploadCompressedTable", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function UploadCompressedTable(CompressedTable As Byte()) As SynchReturn
            ' Invoke sends the parameters in the order of the array under the given method name.
            ' Element 0 of its result is the return value, cast to SynchReturn. A SOAP fault
            ' surfaces as an exception rather than as a SynchReturn.
            Return CType(Invoke("UploadCompressedTable", New Object() {CompressedTable})(0), SynchReturn)
        End Function

        <SoapDocumentMethod(ServiceNamespace & "DeleteRecordsCompressed", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function DeleteRecordsCompressed(CompressedTable As Byte(), ColumnNames As String, ColumnTypes As String) As SynchReturn
            ' ColumnNames and ColumnTypes go to the service as plain strings, exactly as given;
            ' their format is not checked here.
            Return CType(Invoke("DeleteRecordsCompressed", New Object() {CompressedTable, ColumnNames, ColumnTypes})(0), SynchReturn)
        End Function

        <SoapDocumentMethod(ServiceNamespace & "CreateDatabaseStructure", RequestNamespace:=ServiceNamespace, ResponseNamespace:=ServiceNamespace, Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Function CreateDatabaseStructure(TableName As String, Columns As System.Xml.XmlElement) As SynchReturn
            ' Columns can be the XmlElement that Serialization.Serialize returns for a
            ' DBEntityArraylist. The XmlInclude on that list lets its Column items serialize.
            Return CType(Invoke("CreateDatabaseStructure", New Object() {TableName, Columns})(0), SynchReturn)
        End Function
    End Class
End Namespace
