' Talks to a remote synchronization service through a generated web service proxy held in WS.
' Initialize must run first: it reads the URL and login values from the IHttpSynchServerUser
' settings, creates the proxy and attaches the login values as cookies scoped to the service host.
' UploadTable and DeleteRecords both turn the DataSet into its XML text, encode it as UTF-8 and
' deflate it at best compression before sending the bytes, and DeleteRecords also sends the
' primary key names and types. CreateDatabaseStructure sends the column list serialized to XML
' instead, and Dispose releases the proxy.
Imports TorteTo.TransferInterface.Core
Imports ICSharpCode.SharpZipLib.Zip.Compression
Imports ICSharpCode.SharpZipLib.Zip.Compression.Streams
Imports System.Net
Imports System.IO

Namespace TransferInterface.ServiceTypes
	Public Class DTAWebService
		Implements IDisposable, IDBSynchServer

		''' <summary>
		''' Created by Initialize and used by every service call, so Initialize has to run before
		''' UploadTable, DeleteRecords or CreateDatabaseStructure.
		''' </summary>
		Private WS As SydaRaDBSynchInterface.DBSynchServer.SynchInterface
		Public ReadOnly Property AppliesToServerUserInterface() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.AppliesToServerUserInterface
			Get
				Return GetType(IHttpSynchServerUser).ToString
			End Get
		End Property

		Public ReadOnly Property Description() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.Description
			Get
				Return "Connects to an instance of the Data Transport Agent Web Service, available upon request from www.datatransport.example"
			End Get
		End Property

		Public ReadOnly Property Name() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.Name
			Get
				Return "Data Transport Agent Web Service"
			End Get
		End Property

		Public Sub Initialize(ByVal Synch As TorteTo.SynchronizeBase) Implements TorteTo.TransferInterface.Core.IDBSynchServer.Initialize
            Try
                ' A Synch object without IHttpSynchServerUser, a malformed URL in the Uri
                ' constructor or any other failure here is rethrown as a plain Exception with the
                ' connection message in front of the original text.
                With CType(Synch, TorteTo.TransferInterface.IHttpSynchServerUser)
                    Dim WebServiceURL As String = .WebServiceURL
                    Dim WebServiceUserID As String = .WebServiceUserID
                    Dim WebServicePassword As String = .WebServicePassword
                    WS = New SydaRaDBSynchInterface.DBSynchServer.SynchInterface
                    WS.Url = WebServiceURL
                    WS.PreAuthenticate = True
                    WS.Credentials = System.Net.CredentialCache.DefaultCredentials

                    Dim WebServiceURLAsURI As New System.Uri(WebServiceURL)
                    ' Room for the two optional cookies below; each is added only for a non-empty
                    ' value and is scoped to the URL's host, so the proxy sends it with every call
                    ' to that host.
                    WS.CookieContainer = New System.Net.CookieContainer(2)
                    If WebServiceUserID <> "" Then
                        Dim Cookie As New System.Net.Cookie("mglksop4", WebServiceUserID)
                        Cookie.Domain = WebServiceURLAsURI.Host
                        WS.CookieContainer.Add(Cookie)
                    End If
                    If WebServicePassword <> "" Then
                        Dim Cookie As New System.Net.Cookie("i34jm549d", WebServicePassword)
                        Cookie.Domain = WebServiceURLAsURI.Host
                        WS.CookieContainer.Add(Cookie)
                    End If
                End With
            Catch ex As Exception
                Throw New Exception("The connection to the central server could not be initialized: " & ex.Message)
            End Try
		End Sub

        Public Sub Dispose() Implements TorteTo.TransferInterface.Core.IDBSynchServer.Dispose, System.IDisposable.Dispose
            Try
                ' Disposal errors are ignored, and a proxy that was never created is skipped.
                If Not WS Is Nothing Then WS.Dispose()
            Catch ex As Exception
            End Try
        End Sub

        Public Function UploadTable(ByVal Table As System.Data.DataSet, ByVal TransferKey As String) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.UploadTable
            Dim Deflate As New Deflater(Deflater.BEST_COMPRESSION)
            Dim MStream As New MemoryStream
            Dim DeflateStream As New DeflaterOutputStream(MStream, Deflate)
            ' GetXml yields the data without schema; its UTF-8 bytes are deflated into the memory
            ' stream.
            Dim C As String = Table.GetXml
            Dim B As Byte()
            Try
                Dim Buffer() As Byte = System.Text.Encoding.UTF8.GetBytes(C)
                DeflateStream.Write(Buffer, 0, Buffer.Length)
                ' Finish writes the compressor's pending output and end marker; reading MStream
                ' before it would give an incomplete compressed stream.
                DeflateStream.Finish()
                DeflateStream.Flush()
                B = MStream.ToArray
            Finally
                MStream.Close()
                DeflateStream.Close()
            End Try

            Return WS.UploadCompressedTable(B)

        End Function

        Public Function DeleteRecords(ByVal Table As System.Data.DataSet, ByVal PrimaryKeys As System.Collections.ArrayList) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.DeleteRecords
            ' Key names and SQL types are appended in one loop, so the n-th name and the n-th type
            ' belong to the same column; each PrimaryKeys element must be a Column or the For Each
            ' cast throws.
            Dim ColumnNames As New SydaRa.Text.StringBuilder(",", 100, True)
            Dim ColumnTypes As New SydaRa.Text.StringBuilder(",", 100, True)
            For Each Col As SydaRa.DB.DBInspector.DBEntities.Column In PrimaryKeys
                ColumnNames.Append(Col.Name)
                ColumnTypes.Append(Col.SQLColumnType.ToString)
            Next

            ' Same deflate step as UploadTable, sent to the service together with the two key
            ' strings.
            Dim Deflate As New Deflater(Deflater.BEST_COMPRESSION)
            Dim MStream As New MemoryStream
            Dim DeflateStream As New DeflaterOutputStream(MStream, Deflate)
            Dim C As String = Table.GetXml
            Dim B As Byte()
            Try
                Dim Buffer() As Byte = System.Text.Encoding.UTF8.GetBytes(C)
                DeflateStream.Write(Buffer, 0, Buffer.Length)
                DeflateStream.Finish()
                DeflateStream.Flush()
                B = MStream.ToArray
            Finally
                MStream.Close()
                DeflateStream.Close()
            End Try
            Return WS.DeleteRecordsCompressed(B, ColumnNames.ToString, ColumnTypes.ToString)
        End Function


        Public Function CreateDatabaseStructure(ByVal TableName As String, ByVal Columns As System.Collections.ArrayList) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.CreateDatabaseStructure
            ' The columns are copied into the proxy's DBEntityArraylist and serialized to one
            ' XmlElement, which is sent along with the table name.
            Dim A As New SydaRaDBSynchInterface.DBEntityArraylist
            A.AddRange(Columns)
            Dim Elem As System.Xml.XmlElement = SydaRa.Objects.Serialization.Serialize(A)
            Return WS.CreateDatabaseStructure(TableName, Elem)

        End Function


    End Class

End Namespace
