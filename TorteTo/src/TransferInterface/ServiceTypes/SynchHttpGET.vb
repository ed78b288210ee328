' Changes only how SynchHttpRequest packages its data: the same action, id, table name and per-row
' values go into the WebClient query string instead of request headers, so the base class's
' DownloadData call carries them in the URL.
Imports System.Net
Imports System.Web
Imports System.IO.Compression


Namespace TransferInterface.ServiceTypes
	Public Class SynchHttpGET
		Inherits SynchHttpRequest

		Public Overrides ReadOnly Property Description() As String
			Get
				Return "Sends data to the specified URL by suffixing traditional GET parameters"
			End Get
		End Property

		Public Overrides ReadOnly Property Name() As String
			Get
				Return "HTTP call using GET-formatted query string"
			End Get
		End Property

		''' <summary>
		''' Returns Nothing for an empty first table, which the base Upload turns into an error.
		''' Keys follow the header scheme: row 0 with columns Id and Name adds StartRow_0=0,
		''' row_0_Id and row_0_Name.
		''' </summary>
		Protected Overrides Function CreateWebClientCall(ByVal ActionName As String, ByVal Table As System.Data.DataSet) As System.Net.WebClient
			If Table.Tables(0).Rows.Count = 0 Then
				Return Nothing
			End If

			Try
				Dim W As New WebClient
				W.QueryString.Add("actiontype", ActionName)
				W.QueryString.Add("id", UserID)
				W.QueryString.Add("ROW_UPLOADTYPE", Table.Tables(0).TableName)
				Dim R As System.Data.DataRow
				Dim RowNum, I As Integer
				Dim ColName As String
				Dim Value As String
				Dim RowName As String
				For RowNum = 0 To Table.Tables(0).Rows.Count - 1
					R = Table.Tables(0).Rows(RowNum)
					W.QueryString.Add("StartRow_" & RowNum, CStr(RowNum))
					For I = 0 To Table.Tables(0).Columns.Count - 1
						ColName = Table.Tables(0).Columns(I).ColumnName
						Value = SydaRa.Conversion.ToText(R(I))
						RowName = "row_" & RowNum & "_" & ColName
						W.QueryString.Add(RowName, Value)
					Next
				Next

                Return W

            Catch ex As Exception
                Throw New Exception("Could not add query string: " & ex.Message)
            End Try

		End Function


	End Class

End Namespace
