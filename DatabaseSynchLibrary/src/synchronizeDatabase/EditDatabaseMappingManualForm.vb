' Shows a dialog for creating or editing a table mapping, and writes the user's changes straight
' into the DBMapping passed to the constructor. On load, the title is chosen from whether the
' mapping is blank. The three type dropdowns are then filled, and the mapping's values are copied
' into the controls. Save checks the input and rebuilds the mapping's column and primary key lists
' from the boxes. It then sets MappingAdded and closes.
Imports SydaRa.DB.DBInspector.DBEntities
Imports SydaRa.DB.DBInspector
Imports SydaRa.DB
Namespace synchronizeDatabase
Public Class EditDatabaseMappingManualForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New(ByVal DatabaseToExtractInfoFrom As BaseDatabase, ByVal DBMappingToEdit As DBMapping)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SourceDB = DatabaseToExtractInfoFrom
        Me.Mapping = DBMappingToEdit
    End Sub

#End Region

#Region " Member Vars "
    ''' <summary>
    ''' Set to True only after a save that passes validation and raises no exception; closing any
    ''' other way leaves it False.
    ''' </summary>
    Public MappingAdded As Boolean
    Private SourceDB As BaseDatabase
    Private Mapping As DBMapping


    Private FormPath As System.Drawing.Drawing2D.GraphicsPath
    Private BoxPath As System.Drawing.Drawing2D.GraphicsPath
    Private BoxBrush As System.Drawing.Drawing2D.LinearGradientBrush
    Private BorderPen As New System.Drawing.Pen(Drawing.Color.Black, 2)


#End Region

#Region " Form Loading "
    Private Sub EditDatabaseMappingForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A mapping whose Fields and TableName are both empty counts as new.
        If Mapping.Fields = "" And Mapping.TableName = "" Then
            Me.Text = "Create Mapping"

        Else
            Me.Text = "Edit Mapping"
        End If
        ' This must run before BindData, because BindPrimaryKey picks its selection from the
        ' dropdown items.
        BindPrimaryKeyTypes()
        BindData()
    End Sub

    Private Sub BindPrimaryKeyTypes()
        'Bind each dropdown with the ColumnTypes
        DrpPrimaryType1.DataSource = [Enum].GetNames(GetType(DBEntities.ColumnTypes))
        DrpPrimaryType2.DataSource = [Enum].GetNames(GetType(DBEntities.ColumnTypes))
        DrpPrimaryType3.DataSource = [Enum].GetNames(GetType(DBEntities.ColumnTypes))
    End Sub

    Private Sub BindData()
        'Bind standard values
        Me.TxtTable.Text = Me.Mapping.TableName
        ' Fields is stored comma-separated and shown one per line, so "Id,Name" appears as two
        ' lines.
        Me.TxtColumns.Text = Mapping.Fields.Replace(",", ControlChars.CrLf)
        Me.TxtWhere.Text = Mapping.Where

        'Bind the primary key text and types
        If Mapping.PrimaryKeys.Count > 0 Then BindPrimaryKey(Mapping.PrimaryKeys.Item(0), Me.TxtPrimary1, Me.DrpPrimaryType1)
        If Mapping.PrimaryKeys.Count > 1 Then BindPrimaryKey(Mapping.PrimaryKeys.Item(1), Me.TxtPrimary2, Me.DrpPrimaryType2)
        ' At most three keys are shown. Any further keys are lost on save, because PrimaryKeys is
        ' cleared and refilled only from these three boxes.
        If Mapping.PrimaryKeys.Count > 2 Then BindPrimaryKey(Mapping.PrimaryKeys.Item(2), Me.TxtPrimary3, Me.DrpPrimaryType3)
    End Sub

    Private Sub BindPrimaryKey(ByVal Key As Column, ByRef Txt As System.Windows.Forms.TextBox, ByRef Drp As System.Windows.Forms.ComboBox)
        Dim Type As ColumnTypes
        Txt.Text = Key.Name
        For I As Integer = 0 To Drp.Items.Count - 1
            ' Each item name is parsed back to its enum value and compared with the key's type. If
            ' nothing matches, the dropdown's selection is left unchanged.
            Type = CType([Enum].Parse(GetType(ColumnTypes), Drp.Items.Item(I)), Integer)
            If Type = Key.SQLColumnType Then Drp.SelectedIndex = I : Exit For
        Next
    End Sub

#End Region

#Region " Form Events "
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        'Save current values
        Dim Errors As New SydaRa.Text.StringBuilder(ControlChars.CrLf, 100, True)
        Try
            Dim TableName As String = Me.TxtTable.Text
            ' The trimmed text is written back so that the empty checks and the saved key names
            ' both use it.
            Me.TxtPrimary1.Text = Trim(Me.TxtPrimary1.Text)
            Me.TxtPrimary2.Text = Trim(Me.TxtPrimary2.Text)
            Me.TxtPrimary3.Text = Trim(Me.TxtPrimary3.Text)

            If TableName = "" Then
                Errors.Append("Please specfify a table to upload")
            Else
                If Me.TxtColumns.Text = "" Then
                    Errors.Append("You have not specified the columns to upload")
                End If

                If Me.TxtPrimary1.Text = "" And Me.TxtPrimary2.Text = "" And Me.TxtPrimary3.Text = "" Then
                    Errors.Append("Please specify at least one unique identifier for this table")
                Else
                    ' Keys must start in the first box. For example, a blank first box with a
                    ' filled second box stops the save.
                    If Me.TxtPrimary1.Text = "" And (Not Me.TxtPrimary2.Text = "" Or Not Me.TxtPrimary3.Text = "") Then
                        Errors.Append("Please indicate the type for each primary key column")
                    End If
                End If

            End If
            If Errors.Length > 0 Then
                MsgBox(Errors.ToString, , "Mappings") : Exit Sub
            End If

            'Bind the table name and get each column in the list
            Me.Mapping.TableName = TableName
            Mapping.Columns.Clear()
            For Each Col As String In Me.TxtColumns.Text.Split(ControlChars.CrLf)
                ' Trim strips that LF along with leading and trailing spaces, so the name match
                ' in SavePrimaryKey compares trimmed names.
                Col = Col.Trim()
                If Col <> "" Then
                    ' Plain columns get an unknown type and are not marked as keys.
                    Mapping.Columns.Add(New Column(Col, ColumnTypes.UnknownType, False))
                End If
            Next

            'Bind primary key
            Mapping.PrimaryKeys.Clear()
            If Me.TxtPrimary1.Text <> "" Then SavePrimaryKey(Me.TxtPrimary1, Me.DrpPrimaryType1)
            If Me.TxtPrimary2.Text <> "" Then SavePrimaryKey(Me.TxtPrimary2, Me.DrpPrimaryType2)
            If Me.TxtPrimary3.Text <> "" Then SavePrimaryKey(Me.TxtPrimary3, Me.DrpPrimaryType3)

            'Bind where clause
            Me.Mapping.Where = Me.TxtWhere.Text
            MappingAdded = True
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, , "Mappings")
        End Try
    End Sub


    ''' <summary>
    ''' Builds a key column from the box text and the type named by the dropdown text, then adds it
    ''' to PrimaryKeys. If no existing column has the same name, it also appends that key column to
    ''' Columns. A dropdown text that is not a ColumnTypes name makes Enum.Parse throw, which
    ''' BtnSave_Click reports.
    ''' </summary>
    Private Sub SavePrimaryKey(ByRef Txt As System.Windows.Forms.TextBox, ByRef Drp As System.Windows.Forms.ComboBox)
        Dim Typ As ColumnTypes = CType([Enum].Parse(GetType(ColumnTypes), Drp.Text), Integer)
        Dim Found As Boolean
        Dim Col As New DBEntities.Column(Txt.Text, Typ, True)
        Mapping.PrimaryKeys.Add(Col)

        'See if we already have it in the column list as a simple value
        Found = False
        For Each Column As DBEntities.Column In Mapping.Columns
            If Column.Name = Col.Name Then Found = True : Exit For
        Next

        If Not Found Then
            Mapping.Columns.Add(Col)
        End If
    End Sub

#End Region

End Class
End Namespace
