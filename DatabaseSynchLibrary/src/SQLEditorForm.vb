''' <summary>
''' An editor dialog for SQL text. ConnectionString and DatabaseConnectionType are copied into a new
''' QueryDatabase each time the query runs, so they must be set before executing. Running the query
''' fills the results tab with one read-only grid per returned table, stacked from top to bottom.
''' The SQL property and IsSaved let the caller read the edited text and tell whether Save closed
''' the form.
''' </summary>
Public Class SQLEditorForm
    ''' <summary>
    ''' Stays False unless Save is clicked, so a cancel or a plain window close reads as not saved.
    ''' </summary>
    Public IsSaved As Boolean = False
    Public ConnectionString As String = ""
    Public DatabaseConnectionType As String = ""


    Public Property SQL() As String
        Get
            Return TxtSQL.Text
        End Get
        Set(ByVal Value As String)
            TxtSQL.Text = Value
        End Set
    End Property

    Private Sub SQLEditorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TxtSQL.Focus()

    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        IsSaved = True
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        If MsgBox("Are you sure you wish to close the editor without saving?", MsgBoxStyle.YesNo, "Close without saving...") = MsgBoxResult.Yes Then
            Me.Close()
        End If
    End Sub

    Private Sub BtnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExecute.Click
        Dim db As QueryDatabase.QueryDatabase = Nothing

        Try

            TabControl1.SelectedTab = TabMessage
            TxtTrace.Text = ""

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            db = New QueryDatabase.QueryDatabase
            db.SQL = TxtSQL.Text
            db.ConnectionString = Me.ConnectionString
            db.DatabaseConnectionType = Me.DatabaseConnectionType
            db.Transport()

            TabResults.Controls.Clear()

            ' With no data set, the results tab stays empty and the message tab stays selected,
            ' while Finally still disposes the query and restores the cursor.
            If db.ResultDataSet Is Nothing Then Exit Sub

            Dim top As Integer = 0
            For Each t As DataTable In db.ResultDataSet.Tables
                Dim dgr As New DataGridView
                ' A single grid is anchored on all sides so it resizes with the tab; with several,
                ' the bottom anchor is left off so the stacked grids keep their heights.
                If db.ResultDataSet.Tables.Count = 1 Then
                    dgr.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Bottom Or AnchorStyles.Right
                Else
                    dgr.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
                End If

                dgr.Width = TabResults.Width - 5
                ' Tables share the tab's height equally: a 300-pixel tab with three tables gives
                ' 100-pixel grids at tops 0, 105 and 210, after the 5-pixel gap.
                dgr.Height = TabResults.Height / db.ResultDataSet.Tables.Count
                dgr.Top = top
                dgr.Left = 0
                dgr.DataSource = t

                dgr.ReadOnly = True
                dgr.AutoResizeColumns()
                TabResults.Controls.Add(dgr)
                top += dgr.Height + 5
            Next t
            TabControl1.SelectedTab = TabResults
        Catch excSQL As Exception
            MessageBox.Show(excSQL.Message, "Error", MessageBoxButtons.OK)
        Finally
            If Not db Is Nothing Then db.Dispose()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            TxtSQL.Focus()
        End Try

    End Sub

    Private Sub TxtSQL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSQL.KeyDown
        ' Ctrl+E or F5 run the same path as the execute button, and Handled keeps the key from
        ' reaching the text box.
        If (e.Control And e.KeyCode = Keys.E) Or e.KeyCode = Keys.F5 Then
            BtnExecute_Click(Nothing, Nothing)
            e.Handled = True
        End If
    End Sub
End Class
