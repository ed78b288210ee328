' The "View Selected Files" list of both settings controls.
Partial Public Class FileListForm

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

    End Sub

    ''' <summary>
    ''' Lists the files a filter selects: IO.FileInfo (File Transfer/Backup, FTP Upload) or
    ''' FTPFileExtended (FTP Download).
    ''' </summary>
    Public Sub BindFiles(ByVal Files As ArrayList)
        LstFiles.Items.Clear()
        For Each F As Object In Files
            Dim LstItem As ListViewItem
            If TypeOf F Is FTPDownload.FTPFileExtended Then
                Dim Remote As FTPDownload.FTPFileExtended = DirectCast(F, FTPDownload.FTPFileExtended)
                LstItem = New ListViewItem(Remote.FullName)
                LstItem.SubItems.Add(Remote.LastModified.ToString)
            Else
                Dim Local As IO.FileInfo = DirectCast(F, IO.FileInfo)
                LstItem = New ListViewItem(Local.FullName)
                LstItem.SubItems.Add(Local.LastWriteTime.ToString)
            End If
            LstFiles.Items.Add(LstItem)
        Next

        If LstFiles.Items.Count = 0 Then
            LstFiles.Items.Add(New ListViewItem("No files match your selection"))
        End If
        Me.Text = "Selected Files (" & Files.Count & ")"

    End Sub
End Class
