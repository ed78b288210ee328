' Lets the user edit a QueryDatabase synch's SQL, connection string, timeout and database type. On
' load, BindDatabaseTypes fills the dropdown with the available database types, and then the
' stored values are copied into the controls. The stored type is re-selected by matching its full
' type name. Save writes the controls back to the synch. The execute button opens a SQL editor
' dialog on the current, possibly unsaved, values.
Imports TorteTo
Imports SydaRa.DB
Imports System.Windows.Forms

Namespace QueryDatabase
Public Class SettingsControl
    Inherits SettingsControlBase

    Private ReadOnly Property Synch() As QueryDatabase
        Get
            ' CType throws if SynchToEdit is not a QueryDatabase.
            Return CType(Me.SynchToEdit, QueryDatabase)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub SettingsControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Binding must run before the matching loop below so that the loop has items to search.
        Call Me.BindDatabaseTypes()
        Me.TxtSQL.Text = Me.Synch.SQL
        Me.TxtSqlConn.Text = Me.Synch.ConnectionString
        Me.TxtTimeout.Text = Me.Synch.TimeoutSeconds.ToString

        ' If no item matches, for example when the stored type name is empty, the placeholder at
        ' index 0 stays selected. The placeholder's Nothing Tag makes the loop skip it.
        For Each _i As ListViewItem In Me.DrpDatabaseType.Items
            If _i.Tag IsNot Nothing AndAlso CType(_i.Tag, BaseDatabase).GetType.FullName = Me.Synch.DatabaseConnectionType Then
                Me.DrpDatabaseType.SelectedIndex = Me.DrpDatabaseType.Items.IndexOf(_i)
                Exit Sub
            End If
        Next

    End Sub


    Private Sub BindDatabaseTypes()
        Try

            Dim _types As List(Of BaseDatabase) = BaseDatabase.GetAvailableTypes()

            Me.DrpDatabaseType.Items.Clear()

            For Each db As BaseDatabase In _types

                Dim li As New ListViewItem
                li.Tag = db
                li.Text = db.Description
                Me.DrpDatabaseType.Items.Add(li)
            Next
            ' The placeholder is inserted after the loop so it lands at index 0 with no Tag. Save
            ' and BtnExecute_Click read that as "no type" and store "".
            Me.DrpDatabaseType.Items.Insert(0, New ListViewItem("Please select..."))

            Me.DrpDatabaseType.DisplayMember = "Text"

            Me.DrpDatabaseType.SelectedIndex = 0

        Catch ex As Exception
            MessageBox.Show("Sorry, the list of available database types could not be loaded (" & ex.Message & "). Please contact the developers", "Database Types", MessageBoxButtons.OK)
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Public Overrides Sub Save()
        Me.Synch.SQL = Me.TxtSQL.Text
        Me.Synch.ConnectionString = Me.TxtSqlConn.Text
        Me.Synch.TimeoutSeconds = SydaRa.Conversion.ToInteger(Me.TxtTimeout.Text)
        ' Only negative values fall back, so -5 becomes 30 while 0 is kept as entered.
        If Me.Synch.TimeoutSeconds < 0 Then Me.Synch.TimeoutSeconds = 30

        Dim db As BaseDatabase = CType(DirectCast(Me.DrpDatabaseType.SelectedItem, ListViewItem).Tag, BaseDatabase)
        If db IsNot Nothing Then
            Me.Synch.DatabaseConnectionType = db.GetType.FullName
        Else
            Me.Synch.DatabaseConnectionType = ""
        End If
    End Sub


    Private Sub BtnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExecute.Click
        Dim _f As SQLEditorForm = Nothing
        Try
            _f = New SQLEditorForm

            _f.SQL = Me.TxtSQL.Text
            _f.ConnectionString = Me.TxtSqlConn.Text

            Dim _databaseType As String = ""

            Dim db As BaseDatabase = CType(DirectCast(Me.DrpDatabaseType.SelectedItem, ListViewItem).Tag, BaseDatabase)
            If db IsNot Nothing Then
                _databaseType = db.GetType.FullName
            Else
                _databaseType = ""
            End If

            _f.DatabaseConnectionType = _databaseType

            _f.ShowDialog()
            ' Only the SQL comes back from the editor. Connection string or type changes made
            ' there are discarded.
            If _f.IsSaved Then
                Me.TxtSQL.Text = _f.SQL
            End If


        Catch ex As Exception
            MessageBox.Show("The editor encountered an error: " & ex.Message, "Editor Error", MessageBoxButtons.OK)
            Trace.WriteLine(("The editor encountered an error: " & ex.ToString), "error")
        Finally
            ' _f is Nothing here only if the SQLEditorForm constructor threw.
            If _f IsNot Nothing Then
                _f.Dispose()
            End If
        End Try
    End Sub
End Class
End Namespace
