' Lists the files awaiting synchronization in a two-column list view, one row per file with its
' name and a Deleted or Modified status. BindFiles passes each non-null table through AddTable,
' which reads only the FileName column. If nothing was added, it shows a single message row
' instead. On load, both columns are set to sort as text.
Partial Public Class TransferPreviewForm

    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

    End Sub

    Public Sub BindFiles(ByVal Deleted As DataTable, ByVal Modified As DataTable)
        If Deleted IsNot Nothing Then
            AddTable(Deleted, "Deleted")
        End If
        If Modified IsNot Nothing Then
            AddTable(Modified, "Modified")
        End If
        ' Nothing clears the list first, so calling BindFiles again appends to the existing rows.
        If LstFiles.Items.Count = 0 Then
            Dim LstItem As New ListViewItem("There are no files that require synchronization")
            LstFiles.Items.Add(LstItem)
        End If

    End Sub

    Private Sub AddTable(ByVal DT As DataTable, ByVal Status As String)
        For Each DRow As DataRow In DT.Rows
            Dim LstItem As New ListViewItem(SydaRa.Conversion.ToText(DRow("FileName")))
            LstItem.SubItems.Add(Status)
            LstFiles.Items.Add(LstItem)
        Next
    End Sub

    Private Sub TransferPreviewForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Column 0 holds the file name and column 1 holds the status subitem added in AddTable.
        LstFiles.ColumnSorts(0) = SydaRa.Forms.Controls.ListView.ColumnType.Text
        LstFiles.ColumnSorts(1) = SydaRa.Forms.Controls.ListView.ColumnType.Text
    End Sub
End Class
