' Sends synchronization data to a plain HTTP endpoint by putting each row of the first table into
' request headers and reading a small tagged reply. Initialize must run first, because it copies
' the URL and user id from the IHttpSynchServerUser settings into public fields. UploadTable,
' DeleteRecords and CreateDatabaseStructure all go through Upload, with the actions create, delete
' and createtable_ plus the table name. Upload builds the request via the overridable
' CreateWebClientCall, which SynchHttpGET replaces to use the query string, and it turns the
' reply's success and error tags into the returned SynchReturn.
Imports TorteTo.TransferInterface.Core
Imports System.Net
Imports System.Web
Imports System.IO.Compression
Imports System.Text.RegularExpressions


Namespace TransferInterface.ServiceTypes
	Public Class SynchHttpRequest
		Implements IDisposable, IDBSynchServer

		''' <summary>
		''' Filled by Initialize; UserID is sent as the id value and URL is the target of every
		''' request.
		''' </summary>
		Public UserID As String
		Public URL As String
		Public Password As String

		Public Overridable ReadOnly Property Description() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.Description
			Get
				Return "Posts data to the specified URL by embedding records in the header"
			End Get
		End Property

		Public Overridable ReadOnly Property Name() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.Name
			Get
				Return "HTTP call using embedded header information"
			End Get
		End Property

		Public Sub Initialize(ByVal Synch As TorteTo.SynchronizeBase) Implements TorteTo.TransferInterface.Core.IDBSynchServer.Initialize
			Try
				' A Synch object without IHttpSynchServerUser fails this cast and is reported as a
				' plain Exception carrying only the message text.
				With CType(Synch, TorteTo.TransferInterface.IHttpSynchServerUser)
                    URL = .WebServiceURL
                    UserID = .WebServiceUserID
                    Password = .WebServicePassword
                End With
            Catch ex As Exception
                Throw New Exception("The connection to the central server could not be initialized: " & ex.Message)
            End Try
        End Sub

        Public Sub Dispose() Implements TorteTo.TransferInterface.Core.IDBSynchServer.Dispose, System.IDisposable.Dispose

        End Sub

        Public Function DeleteRecords(ByVal Table As System.Data.DataSet, ByVal PrimaryKeys As System.Collections.ArrayList) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.DeleteRecords
            ' Rows are sent under the delete action through the same path as uploads.
            Return Upload("delete", Table)
        End Function

        ''' <summary>
        ''' Returns Nothing when the first table has no rows. Otherwise each row adds a StartRow_n
        ''' marker and one row_n_Column header per column, with values converted to text; 2 rows of
        ''' 3 columns give 3 fixed headers plus 2 × 4 = 11. A name or value the header collection
        ''' rejects is rethrown with the "Could not add headers" prefix.
        ''' </summary>
        Protected Overridable Function CreateWebClientCall(ByVal ActionName As String, ByVal Table As System.Data.DataSet) As System.Net.WebClient
            If Table.Tables(0).Rows.Count = 0 Then
                Return Nothing
            End If

            Try
                Dim W As New WebClient
                W.Headers.Add("actiontype", ActionName)
                W.Headers.Add("id", UserID)
                W.Headers.Add("ROW_UPLOADTYPE", Table.Tables(0).TableName)
                Dim R As System.Data.DataRow
                Dim RowNum, I As Integer
                Dim ColName As String
                Dim Value As String
                Dim RowName As String
                For RowNum = 0 To Table.Tables(0).Rows.Count - 1
                    R = Table.Tables(0).Rows(RowNum)
                    W.Headers.Add("StartRow_" & RowNum, RowNum.ToString)
                    For I = 0 To Table.Tables(0).Columns.Count - 1
                        ColName = Table.Tables(0).Columns(I).ColumnName
                        Value = SydaRa.Conversion.ToText(R(I))
                        RowName = "row_" & RowNum & "_" & ColName
                        W.Headers.Add(RowName, Value)
                    Next
                Next

                Return W
            Catch ex As Exception
                Throw New Exception("Could not add headers: " & ex.Message)
            End Try

        End Function


        ''' <summary>
        ''' Builds the request, sends it with DownloadData (a GET that returns the response body),
        ''' disposes the client whether or not that worked, decodes the body as UTF-8, then takes
        ''' the first success, error and message tag contents with regular expressions.
        ''' </summary>
        Private Function Upload(ByVal ActionName As String, ByVal Table As System.Data.DataSet) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn


            Dim Webclient As WebClient = CreateWebClientCall(ActionName, Table)
            If Webclient Is Nothing Then
                Throw New Exception("There are no rows to send in the first table")
            End If

            Dim B() As Byte
            Try
                B = Webclient.DownloadData(URL)
            Catch ex As Exception
                Throw New Exception("The receiving URL refused the request or timed out: " & ex.Message)
            Finally
                Webclient.Dispose()
            End Try

            Dim Encoding As New System.Text.UTF8Encoding
            Dim Result As String = Encoding.GetString(B)

            Dim Output As New SydaRaDBSynchInterface.DBSynchServer.SynchReturn
            Dim Success, ErrorMessage, Message As String
            Try
                ' Match.Result throws when the pattern did not match, and that is how a missing
                ' tag is detected. Without RegexOptions.Singleline the dot does not cross line
                ' breaks, so content spread over several lines also counts as missing. For
                ' <success>true</success> the group yields true.
                Success = Regex.Match(Result, "<success\b[^>]*>(.*?)</success>").Result("${1}")
            Catch ex As Exception
                Throw New Exception("There was no <success/> tag in the returned message")
            End Try
            Try
                ErrorMessage = Regex.Match(Result, "<error\b[^>]*>(.*?)</error>").Result("${1}")
            Catch ex As Exception
                Throw New Exception("There was no <error/> tag in the returned message")
            End Try
            Try
                Message = Regex.Match(Result, "<message\b[^>]*>(.*?)</message>").Result("${1}")
            Catch ex As Exception
                Throw New Exception("There was no <message/> tag in the returned message")
            End Try

            ' On failure the server's error text is passed on; on success a fixed text is used.
            Output.Success = SydaRa.Conversion.ToBoolean(Success)
            If Not Output.Success Then
                Output.Message = ErrorMessage
            Else
                Output.Message = "Upload complete"
            End If
            Return Output

        End Function

        Public Function UploadTable(ByVal Table As System.Data.DataSet, ByVal TransferKey As String) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.UploadTable
            Return Upload("create", Table)

        End Function


        Public Function CreateDatabaseStructure(ByVal TableName As String, ByVal Columns As System.Collections.ArrayList) As SydaRaDBSynchInterface.DBSynchServer.SynchReturn Implements TorteTo.TransferInterface.Core.IDBSynchServer.CreateDatabaseStructure
            ' Describes the target table as data: one row per column holding its name, SQL type,
            ' length, key flag and nullability, in a DataTable named after the table so that
            ' ROW_UPLOADTYPE carries the name. An empty column list gives no rows, so Upload
            ' throws. TableName Orders is sent with action createtable_Orders.
            Dim T As New System.Data.DataTable(TableName)
            T.Columns.Add("Name")
            T.Columns.Add("Type")
            T.Columns.Add("Length")
            T.Columns.Add("PrimaryKey")
            T.Columns.Add("IsNullable")
            For Each C As SydaRa.DB.DBInspector.DBEntities.Column In Columns
                Dim R As System.Data.DataRow = T.NewRow
                R("Name") = C.Name(False)
                R("Type") = C.SQLColumnType
                R("Length") = C.MaxLength
                R("PrimaryKey") = C.PrimaryKey
                R("IsNullable") = C.IsNullable
                T.Rows.Add(R)
            Next
            Dim DS As New System.Data.DataSet
            DS.Tables.Add(T)

            Return Upload("createtable_" & TableName, DS)

        End Function

        Public ReadOnly Property AppliesToServerUserInterface() As String Implements TorteTo.TransferInterface.Core.IDBSynchServer.AppliesToServerUserInterface
            Get
                Return GetType(IHttpSynchServerUser).ToString
            End Get
        End Property


    End Class

End Namespace
