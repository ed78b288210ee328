Imports System.Net

Namespace SydaRa.IO.WebDownload

    ''' <summary>Told after each block read: the bytes read so far and the length the server gave (-1 when unknown).</summary>
    Public Delegate Sub DownloadProgressHandler(BytesRead As Integer, TotalBytes As Integer)

    ''' <summary>What a download brought: DataBuffer holds the bytes, or Nothing when none came.</summary>
    Public Class DownloadInfo
        Public DataBuffer As Byte()
    End Class

    ''' <summary>Downloads a URL (http, https, ftp or file) through System.Net, reporting progress.</summary>
    Public Class WebDownload

        Public Function Download(Url As String, Progress As DownloadProgressHandler) As DownloadInfo
            Dim Info As New DownloadInfo
            Dim Request As WebRequest = WebRequest.Create(Url)
            Using Response As WebResponse = Request.GetResponse(), Source As System.IO.Stream = Response.GetResponseStream(), Data As New System.IO.MemoryStream
                Dim Total As Integer = CInt(Math.Min(Response.ContentLength, Integer.MaxValue))
                Dim Block(8191) As Byte
                Dim Count As Integer = Source.Read(Block, 0, Block.Length)
                While Count > 0
                    Data.Write(Block, 0, Count)
                    If Progress IsNot Nothing Then Progress(CInt(Data.Length), Total)
                    Count = Source.Read(Block, 0, Block.Length)
                End While
                If Data.Length > 0 Then Info.DataBuffer = Data.ToArray()
            End Using
            Return Info
        End Function

    End Class
End Namespace
